' Works out the instruction value for one window and assembly by running a fixed, ordered list of
' rules against the window's user-prompt answers. Before each rule, its rule number is loaded into
' one shared BOMRule target, and then the answers are read through CSRuleVariableValue. A rule
' that matches does one of four things: sets a fixed code, turns the chosen answer into a code
' with DataAccess.LookupAttribute, appends a suffix, or passes the work to a helper. Most of these
' rules also add a history entry. Most matches overwrite the running value, so the last matching
' rule usually decides the result, and if no rule matches the method returns an empty string.
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instructions Methods"

    ''' <summary>
    ''' The rules are checked from top to bottom, and a later match replaces the value of an earlier
    ''' one, so where a new rule is placed matters. AssemblyID is passed to the history log and the
    ''' helper, and rules 61330 to 61333 also test it directly in their conditions. InstructionID is
    ''' only passed through to the log calls and the 61826 helper.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case35(ByVal SourceWindow As AWindow, _
                                                 ByVal AssemblyID As Integer, _
                                                 ByVal InstructionID As Integer) As String

        'instruction value
        Dim _instructionValue As String = String.Empty

        'The window
        Dim _window As AWindow = SourceWindow

        'Set up the wrapping
        Dim _vsaWrapping As MIREVELWrapping = Nothing

        'Set up the Grille
        Dim _vsaGrille As AGrilleApp = Nothing

        'Get the wrapping from the unit
        _vsaWrapping = _window.ParentWrapping

        'Get the Grille
        _vsaGrille = _window.Grilleapp

        'set the bom rule
        Dim _windowRuleTarget As New BOMRule()
        ' One BOMRule object serves every rule in this method. Window, wrapping and grille are set
        ' once here, and after that only SetMainProperties and SetLookupProperties change it from
        ' rule to rule.
        _windowRuleTarget.Window = _window
        _windowRuleTarget.Wrapping = _vsaWrapping
        ' The grille and wrapping are read from the window only once, so every rule below sees the
        ' same objects for this call.
        _windowRuleTarget.GrilleApp = _vsaGrille

        Dim _auditDescription As String = String.Empty
        ' _auditValue holds the code chosen by the rule now running, before it is copied or
        ' appended into _instructionValue. It is never reset between rules, but each branch
        ' assigns it before using it, so no value leaks from one rule into the next.
        Dim _auditValue As String = String.Empty

        ' _rulesStringValue holds the raw answer fetched for a lookup rule. It is only meaningful
        ' inside the lookup branch that has just assigned it. _windowInfo_WNAIV35, created just
        ' below, supplies the third argument of every RuleVariable in this method.
        Dim _rulesStringValue As String = ""

        'begin instruction specific code
        Dim _windowInfo_WNAIV35 As New WindowInfo_WNAIV35(_window)

        ' Each rule starts by loading its own rule number (here 10951) into the shared target,
        ' because that target is then passed to every CSRuleVariableValue call in the rule's
        ' condition. The third value, 35, is the same in every rule here except 61826.
        _windowRuleTarget.SetMainProperties(10951, 0, 35, 0, 0, 0)
        ' Rule 10951 matches only when the Paint answer equals No. A VB string = comparison treats
        ' Nothing as an empty string, so a missing answer fails this test instead of throwing.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "No" Then
            _auditValue = "W141"
            ' This is a plain assignment, not an append, so any value set by an earlier rule is
            ' thrown away. The log call then records W141 as a standard value.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(10951, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 10952 tests the same Paint answer as 10951, but for the value that means both sides
        ' are painted alike, and it produces a looked-up code instead of a fixed one.
        _windowRuleTarget.SetMainProperties(10952, 0, 35, 0, 0, 0)
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            ' The lookup properties must be set before the USERPROMPT_LOOKUP fetch on the next
            ' line, because that fetch reads the same target. The second number, 88, is also the
            ' last argument given to LookupAttribute two lines down, so the two must be changed
            ' together.
            _windowRuleTarget.SetLookupProperties(68, 88, "Paint Color")
            ' This second fetch uses the USERPROMPT_LOOKUP section instead of USERPROMPT. Its
            ' result is not used as the code itself; it is handed to LookupAttribute, whose return
            ' value becomes the code.
            _rulesStringValue = CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV3_ColorFinish_PaintColorAnswer, RuleSections.USERPROMPT_LOOKUP, "Color / Finish", "Paint Color"))
            ' Whatever text LookupAttribute returns overwrites the running value with no check. An
            ' empty lookup result therefore also clears anything earlier rules produced.
            _auditValue = DataAccess.LookupAttribute(_rulesStringValue, String.empty, String.empty,"88")
            ' Lookup rules log through AddHistoryLogEntryLookupTableRule and pass the lookup's
            ' name as the last argument. Fixed-code rules pass the code itself, such as W141.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, optionname
            AddHistoryLogEntryLookupTableRule(10952, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "Paint Color")
        End If

        ' Rule 10954 can again set W141, replacing whatever 10951 or 10952 produced.
        _windowRuleTarget.SetMainProperties(10954, 0, 35, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (Inswing and Paint = Interior) or
        ' (Unit Type other than Complete Unit and Paint = Interior). For example, Outswing with
        ' Glass Only and Interior matches through the second group, while Outswing with Complete
        ' Unit and Interior matches neither. An empty Unit Type answer also counts as not Complete
        ' Unit.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV6_UnitType_UnitTypeAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV6_UnitType_UnitTypeAnswer, RuleSections.USERPROMPT, "Unit Type", "Unit Type")) <> "Complete Unit" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "Interior" Then
            _auditValue = "W141"
            ' W141 replaces the running value here as well. The code is the same as in rule 10951,
            ' but the history entry carries this rule's number.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(10954, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 52004 covers the outswing case with exterior paint and gives the same W141 code.
        _windowRuleTarget.SetMainProperties(52004, 0, 35, 0, 0, 0)
        ' There is a single AND group here, so both Outswing and Paint = Exterior must hold.
        ' Unlike 10954, no Unit Type alternative is offered.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "Exterior" Then
            _auditValue = "W141"
            ' This replaces the running value. The swing tested here differs from the first group
            ' of rule 10954, but 10954's second group does not test swing at all.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(52004, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 10956 is the first of four lookup rules that split painting by side and by whether
        ' the parts share one color.
        _windowRuleTarget.SetMainProperties(10956, 0, 35, 0, 0, 0)
        ' This is three OR groups, and each needs Exterior Paint Color = Exterior painted all same
        ' color together with one of: Inswing, Unit Type Glass Only, or Unit Type Glass Moulding
        ' Only. For example, Outswing with Glass Only and all same color matches through the
        ' second group, even though the swing is not Inswing.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV6_UnitType_UnitTypeAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV6_UnitType_UnitTypeAnswer, RuleSections.USERPROMPT, "Unit Type", "Unit Type")) = "Glass Only" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV6_UnitType_UnitTypeAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV6_UnitType_UnitTypeAnswer, RuleSections.USERPROMPT, "Unit Type", "Unit Type")) = "Glass Moulding Only" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" Then
            ' The lookup properties here are 141 and 166. The 166 is passed again as the last
            ' argument of LookupAttribute two lines below.
            _windowRuleTarget.SetLookupProperties(141, 166, "Paint Exterior Color")
            ' The Exterior Color answer is what gets translated, not the Exterior Paint Color
            ' answer tested in the condition.
            _rulesStringValue = CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.USERPROMPT_LOOKUP, "Color / Finish", "Exterior Color"))
            _auditValue = DataAccess.LookupAttribute(_rulesStringValue, String.empty, String.empty,"166")
            ' The looked-up exterior color code replaces the running value, so it supersedes the
            ' W141 set by earlier rules.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, optionname
            AddHistoryLogEntryLookupTableRule(10956, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "Paint Exterior Color")

        End If

        ' Rule 52007 is the outswing, interior-side counterpart of 10956.
        _windowRuleTarget.SetMainProperties(52007, 0, 35, 0, 0, 0)
        ' Only one group applies: Outswing together with Interior Paint Color = Interior painted
        ' all same color. The Glass Only and Glass Moulding Only alternatives of 10956 have no
        ' equivalent here.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV9_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV9_ColorFinish_InteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" Then
            ' The pair 69 and 89 belongs to the interior color lookup, and the 89 reappears as the
            ' LookupAttribute argument below.
            _windowRuleTarget.SetLookupProperties(69, 89, "Paint Interior Color")
            _rulesStringValue = CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV10_ColorFinish_InteriorColorAnswer, RuleSections.USERPROMPT_LOOKUP, "Color / Finish", "Interior Color"))
            ' The Interior Color answer is translated with 89, and the result overwrites the
            ' running value.
            _auditValue = DataAccess.LookupAttribute(_rulesStringValue, String.empty, String.empty,"89")
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, optionname
            AddHistoryLogEntryLookupTableRule(52007, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "Paint Interior Color")

        End If

        ' Rule 10958 handles inswing units whose exterior parts are painted in different colors.
        _windowRuleTarget.SetMainProperties(10958, 0, 35, 0, 0, 0)
        ' This needs Inswing together with Exterior Paint Color = Exterior painted different
        ' colors. In the Inswing case it therefore excludes the first group of 10956, which
        ' requires the all-same-color answer.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" Then
            ' The lookup properties are 64 and 84, and 84 is reused in the LookupAttribute call
            ' below.
            _windowRuleTarget.SetLookupProperties(64, 84, "Paint Exterior GNP Moulding Color Code")
            ' The answer translated here is the exterior glass moulding paint color, not the
            ' general exterior color.
            _rulesStringValue = CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV11_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV11_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer, RuleSections.USERPROMPT_LOOKUP, "Color / Finish", "Exterior Glass Moulding Paint Colors"))
            _auditValue = DataAccess.LookupAttribute(_rulesStringValue, String.empty, String.empty,"84")
            ' This overwrites the running value with the moulding color code.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, optionname
            AddHistoryLogEntryLookupTableRule(10958, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "Paint Exterior GNP Moulding Color Code")

        End If

        ' Rule 52010 is the outswing, interior-side counterpart of 10958.
        _windowRuleTarget.SetMainProperties(52010, 0, 35, 0, 0, 0)
        ' This needs Outswing together with Interior Paint Color = Interior painted different
        ' colors, which excludes 52007 for the same unit.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV9_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV9_ColorFinish_InteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
            ' The lookup properties are 67 and 87, and 87 is reused as the LookupAttribute
            ' argument below.
            _windowRuleTarget.SetLookupProperties(67, 87, "Paint Interior Glass Moulding Color Code")
            _rulesStringValue = CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV12_ColorFinish_InteriorGlassMouldingPaintColorsAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV12_ColorFinish_InteriorGlassMouldingPaintColorsAnswer, RuleSections.USERPROMPT_LOOKUP, "Color / Finish", "Interior Glass Moulding Paint Colors"))
            ' The interior glass moulding paint color answer is translated with 87, and the result
            ' replaces the running value.
            _auditValue = DataAccess.LookupAttribute(_rulesStringValue, String.empty, String.empty,"87")
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, optionname
            AddHistoryLogEntryLookupTableRule(52010, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "Paint Interior Glass Moulding Color Code")

        End If

        ' Rule 59005 is the only rule here that appends to the value instead of replacing it.
        _windowRuleTarget.SetMainProperties(59005, 0, 35, 0, 0, 0)
        ' This is three OR groups: Paint Color = White #137 on its own; Inswing with Exterior
        ' Color = White #137; or Outswing with Interior Color = White #137. For example, if rule
        ' 10952's lookup produced ABC and the Paint Color answer is White #137, the value becomes
        ' ABCP. If no earlier rule matched, it becomes just P.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV3_ColorFinish_PaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint Color")) = "White #137" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Color")) = "White #137" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV5_UnitType_SwingOrientationAnswer, RuleSections.USERPROMPT, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV10_ColorFinish_InteriorColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Interior Color")) = "White #137" Then
            _auditValue = "P"
            ' The &= keeps whatever earlier rules built. Because every later rule that matches
            ' inline overwrites the value, the P suffix survives only if none of them match, or if
            ' the 61826 helper keeps it.
            _instructionValue &= _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(59005, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.APPEND_STD_VALUE, BomHistoryTargets.OPTION, "P")
        End If

        ' Rule 61330 covers assembly 20, using the door panel answers, and assembly 66, using the
        ' sidelite answers. Every OR group starts with its own AssemblyID test, so for any other
        ' assembly AndAlso short-circuits each group before any answer is fetched.
        _windowRuleTarget.SetMainProperties(61330, 0, 35, 0, 0, 0)
        ' For assembly 20 the groups are: glazing method Low E/Argon Vent or Clear Vent; a
        ' Novatech name containing Q470, Q550 or Elevation; a Specialty name containing Venting;
        ' or a Verre Select name that is exactly Comboteck. Assembly 66 uses the sidelite
        ' equivalents and has no glazing-method group. Each substring test comes after an
        ' IsNullOrEmpty check in the same chain, and the IndexOf search ignores case, so a name
        ' like abc q550 xyz matches.
        If AssemblyID = 20 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" OrElse AssemblyID = 20 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Clear Vent" OrElse AssemblyID = 20 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 20 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 20 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 20 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 20 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Verre Select Glass Name")) = "Comboteck" OrElse AssemblyID = 66 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 66 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 66 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Novatech Glass Name")).IndexOf("ELEVATION", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 66 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Specialty Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Specialty Glass Name")).IndexOf("VENTING", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 66 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Verre Select Glass Name")) = "Comboteck" Then
            _auditValue = "W141"
            ' W141 replaces the running value, overriding any color lookup code set above for this
            ' assembly.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(61330, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 61331 repeats the door panel groups of 61330 for assembly 42. AssemblyID has one
        ' value per call, so at most one of the rules 61330 to 61333 can match.
        _windowRuleTarget.SetMainProperties(61331, 0, 35, 0, 0, 0)
        ' These are the same seven door panel groups as in 61330, each starting with AssemblyID =
        ' 42. There are no sidelite groups here.
        If AssemblyID = 42 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" OrElse AssemblyID = 42 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Clear Vent" OrElse AssemblyID = 42 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 42 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 42 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 42 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 42 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Verre Select Glass Name")) = "Comboteck" Then
            _auditValue = "W141"
            ' This replaces the running value with W141, the same as in 61330.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(61331, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 61332 applies the same door panel checks to assembly 43.
        _windowRuleTarget.SetMainProperties(61332, 0, 35, 0, 0, 0)
        ' The seven groups are identical to those of 61331 except for the assembly number. A
        ' change to one glass name or glazing value must be made in all four of these conditions.
        If AssemblyID = 43 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" OrElse AssemblyID = 43 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Clear Vent" OrElse AssemblyID = 43 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 43 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 43 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 43 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 43 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Verre Select Glass Name")) = "Comboteck" Then
            _auditValue = "W141"
            ' This replaces the running value with W141.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(61332, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 61333 applies the same door panel checks to assembly 44.
        _windowRuleTarget.SetMainProperties(61333, 0, 35, 0, 0, 0)
        ' This is the fourth copy of the door panel groups, keyed on AssemblyID = 44. Its first
        ' test short-circuits each group for every other assembly.
        If AssemblyID = 44 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" OrElse AssemblyID = 44 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.USERPROMPT, "Door Panel", "Standard Glazing Method")) = "Clear Vent" OrElse AssemblyID = 44 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 44 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 44 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 44 AndAlso String.IsNullOrEmpty(CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name"))) = False AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse AssemblyID = 44 AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.USERPROMPT, "Door Panel", "Verre Select Glass Name")) = "Comboteck" Then
            _auditValue = "W141"
            ' This replaces the running value with W141.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(61333, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 62032 can set W141 again after all the color lookups above, so when it matches, it
        ' cancels them.
        _windowRuleTarget.SetMainProperties(62032, 0, 35, 0, 0, 0)
        ' This is two groups. The first is exterior painted in different colors with glass
        ' moulding paint colors = No Paint. The second is a Fiberglass slab, exterior painted all
        ' the same color, and a slab painting answer other than Paint. An empty slab painting
        ' answer also satisfies the <> test.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV11_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV11_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Glass Moulding Paint Colors")) = "No Paint" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV22_UnitType_SlabMaterialAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV22_UnitType_SlabMaterialAnswer, RuleSections.USERPROMPT, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.USERPROMPT, "Color / Finish", "Exterior Fiberglass Slab Painting")) <> "Paint" Then
            _auditValue = "W141"
            ' This replaces the running value, including any P suffix added by 59005.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(62032, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "W141")
        End If

        ' Rule 61826 produces no result inline. Its condition only decides whether the helper
        ' runs, and no history entry is added in this method for it.
        _windowRuleTarget.SetMainProperties(61826, 0, 0, 0, 0, 0)
        ' This matches when either the door panel or the sidelite glass moulding answer is
        ' Stainable Woodgrain Glass Moulding or Woodgrain PVC. The door and sidelite answers are
        ' checked independently.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV24_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV24_DoorPanel_GlassMouldingAnswer, RuleSections.USERPROMPT, "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV24_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV24_DoorPanel_GlassMouldingAnswer, RuleSections.USERPROMPT, "Door Panel", "Glass Moulding")) = "Woodgrain PVC" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV25_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV25_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV25_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV25_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.USERPROMPT, "Sidelite Panel", "Sidelite Glass Moulding")) = "Woodgrain PVC" Then
            ' The helper receives the value built so far, the target still loaded with rule 61826,
            ' and the same answer holder. Whatever it returns replaces _instructionValue, so it
            ' can keep, extend or replace the earlier results.
            _instructionValue = GetWindowInstructionValue_Case35_R61826(AssemblyID, InstructionID, _instructionValue, _windowRuleTarget, _windowInfo_WNAIV35)
        End If

        ' Rule 76038 is last, so when it matches, ST-05D overrides every earlier result, including
        ' the helper's value and any P suffix.
        _windowRuleTarget.SetMainProperties(76038, 0, 35, 0, 0, 0)
        ' Both groups need Fiberglass Door Texture = Woodgrain Mahogany and Staining mode = No
        ' Staining. They differ only in whether Paint is Interior or No, so a Paint answer of
        ' Exterior or the same-color option never reaches this code.
        If CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV31_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV31_UnitType_FiberglassDoorTextureAnswer, RuleSections.USERPROMPT, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Mahogany" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV27_ColorFinish_StainingmodeAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV27_ColorFinish_StainingmodeAnswer, RuleSections.USERPROMPT, "Color / Finish", "Staining mode")) = "No Staining" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV31_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV31_UnitType_FiberglassDoorTextureAnswer, RuleSections.USERPROMPT, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Mahogany" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV27_ColorFinish_StainingmodeAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV27_ColorFinish_StainingmodeAnswer, RuleSections.USERPROMPT, "Color / Finish", "Staining mode")) = "No Staining" AndAlso CSRuleVariableValue(_windowRuleTarget, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TABLE, _windowInfo_WNAIV35.QV2_ColorFinish_PaintAnswer, RuleSections.USERPROMPT, "Color / Finish", "Paint")) = "No" Then
            _auditValue = "ST-05D"
            ' This replaces the running value, and since no rule follows, the value is returned
            ' unchanged as the method's result.
            _instructionValue = _auditValue
            'part, AssemblyID, InstructionID, tmiID, bomID, partCount, historyAction, historyTarget, sectionname
            AddHistoryLogEntryStandardValueRule(76038, _instructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.USING_STD_VALUE, BomHistoryTargets.OPTION, "ST-05D")
        End If

        'Return the instructionValue
        Return _instructionValue

    End Function


#End Region

End Class
