' Builds the bill-of-materials instruction string for one window under rule set 34 by running a
' fixed sequence of rules over that window's question answers. A single BOMRule object is
' reconfigured with SetMainProperties before each rule. A WindowInfo_WNAIV34 built from the window
' supplies the answers that CSRuleVariableValue reads, both for qualification tests and as lookup
' inputs. Each rule that qualifies either replaces the running result with a fixed code or a
' DataAccess.LookupAttribute result, appends "P", or passes the value to a per-rule helper, and
' logs the change to the history. Rules run in source order and most of them overwrite, so the
' last qualifying rule decides what is returned, and reordering the blocks changes the output.
Imports WeltaRia
Imports WeltaRia.OrderCSV

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
#Region "Methods - Rule Set - Window Specifications - Paint Color, Paint Interior..."


	''' <summary>
	''' AssemblyID does two jobs: it gates the door and sidelite rules, which only act for 20, 42,
	''' 43, 44 or 66, and it is passed, together with InstructionID, into every history entry. The
	''' result is empty or Nothing only if a lookup or the R61932 helper was the last step to set
	''' it.
	''' </summary>
	Private Function GetWindowInstructionValue_Case34(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' ReturnValue is the running result that every rule either overwrites or appends to. It
		' starts empty, but the first block always replaces it before any rule can append.
		Dim ReturnValue As String = String.Empty

		Dim Window As WeltaRia.AWindow = Nothing
		Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

		' Window is the source window itself. Its parent wrapping and grille app are read next and
		' handed to Rule_34 alongside it.
		Window = SourceWindow
		Wrapping = Nothing
		GrilleApp = Nothing

		Dim WindowNumber As String
		' Get the parent Wrapping
		Wrapping = Window.ParentWrapping
		GrilleApp = Window.Grilleapp
		' One BOMRule is reused for every rule below, and each block resets its main properties
		' before testing. A block added without its own SetMainProperties call would evaluate
		' under the previous rule's action ID.
		Dim Rule_34 As New BOMRule
		Rule_34.Window = Window
		Rule_34.Wrapping = Wrapping
		Rule_34.GrilleApp = GrilleApp
		Dim WindowInstructionValue As String = String.Empty
		WindowNumber = ""
		Dim ColorFinish_PaintColorAnswer As String
		' Built once from the window. Every RuleVariable below takes its answer from one of this
		' object's QV properties, paired with that question's section and label.
		Dim WindowInfo_Case34 As New WindowInfo_WNAIV34(Window)
		' Starts True so the first block runs unconditionally. Every call therefore begins with
		' ReturnValue = "W141", logged under action 11002, which is what comes back when no later
		' rule changes it.
		Dim QualificationsPassed As Boolean = True
		If QualificationsPassed Then
			WindowInstructionValue = "W141"
			ReturnValue = WindowInstructionValue
			' Logged as Added because it sets the value outright. Rule 59006 is the only block
			' here that logs Appended.
			AddHistoryLogEntryStandardValueRule(11002, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "W141")
		End If

		' ActionID 11003 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(11003, 0, 34, 0, 0, 0)
		'		QV2_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV2_ColorFinish_PaintAnswer, RuleSections.Qualification, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
		' Rule 11003 qualifies only when the Paint answer equals "Yes (Exterior and Interior
		' Same)". Any other answer, including an empty one, leaves "W141" in place.
		If QualificationsPassed Then
			'		Paint Color - Lookup
			Rule_34.SetLookupProperties(68, 88, "Paint Color")
			' This Paint Color variable sits in the Action section because it is the lookup input,
			' not a test. ColorFinish_PaintColorAnswer is reused as the lookup input by every
			' lookup block below, whichever colour question it is holding at the time.
			ColorFinish_PaintColorAnswer = CSRuleVariableValue(Rule_34, New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV3_ColorFinish_PaintColorAnswer, RuleSections.Action, "Color / Finish", "Paint Color"))
			' The fourth argument repeats the second number given to SetLookupProperties just
			' above (88 here). Every lookup block keeps that pairing, so changing one requires the
			' same change to the other. The result replaces the running value: a colour answer
			' that looks up to code C makes the method return C unless a later rule overrides it.
			WindowInstructionValue = DataAccess.LookupAttribute(ColorFinish_PaintColorAnswer, String.Empty, String.Empty, "88")
			ReturnValue = WindowInstructionValue
			' Lookup blocks log through AddHistoryLogEntryLookupTableRule with the lookup's name
			' as the last argument. Fixed-code blocks instead pass the code itself, such as
			' "W141".
			AddHistoryLogEntryLookupTableRule(11003, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "Paint Color")
		End If

		' ActionID 11007 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(11007, 0, 34, 0, 0, 0)
		'QV5_UnitType_SwingOrientationAnswer = "Inswing"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV5_UnitType_SwingOrientationAnswer, RuleSections.Qualification, "Unit Type", "Swing Orientation")) = "Inswing"
		' Together with the two assignments below, rule 11007 passes for (Inswing AND interior
		' painted all same color) OR (Glass Only AND interior all same) OR (Glass Moulding Only
		' AND interior all same).
		QualificationsPassed = QualificationsPassed AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color")
		'QV7_UnitType_UnitTypeAnswer = "Glass Only" OR "Glass Moulding Only"
		QualificationsPassed = QualificationsPassed OrElse (CSRuleVariableValue(Rule_34, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV7_UnitType_UnitTypeAnswer, RuleSections.Qualification, "Unit Type", "Unit Type")) = "Glass Only" AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color"))
		' Once QualificationsPassed is True, OrElse skips its right side, so the remaining
		' CSRuleVariableValue calls for this rule are never made. An Outswing "Glass Moulding
		' Only" unit with the interior painted all one colour still qualifies through this branch,
		' because the Glass branches do not test swing.
		QualificationsPassed = QualificationsPassed OrElse (CSRuleVariableValue(Rule_34, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV7_UnitType_UnitTypeAnswer, RuleSections.Qualification, "Unit Type", "Unit Type")) = "Glass Moulding Only" AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color"))
		' If both 11003 and 11007 qualify, this interior result overwrites the earlier
		' paint-colour result, since later rules win.
		If QualificationsPassed Then
			'		Paint Interior Color - Lookup
			Rule_34.SetLookupProperties(69, 89, "Paint Interior Color")
			' Reads the Interior Color answer into the same variable used by rule 11003. The
			' lookup below passes 89, matching the 89 given to SetLookupProperties.
			ColorFinish_PaintColorAnswer = CSRuleVariableValue(Rule_34, New RuleVariable("QV8_ColorFinish_InteriorColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV8_ColorFinish_InteriorColorAnswer, RuleSections.Action, "Color / Finish", "Interior Color"))
			' For example, an Inswing window with the interior painted all same color and an
			' interior colour that looks up to D moves from "W141" (or 11003's result) to D.
			WindowInstructionValue = DataAccess.LookupAttribute(ColorFinish_PaintColorAnswer, String.Empty, String.Empty, "89")
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryLookupTableRule(11007, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "Paint Interior Color")
		End If

		' ActionID 52016 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(52016, 0, 34, 0, 0, 0)
		'QV5_UnitType_SwingOrientationAnswer = "Outswing"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV5_UnitType_SwingOrientationAnswer, RuleSections.Qualification, "Unit Type", "Swing Orientation")) = "Outswing"
		' Rule 52016 mirrors the Inswing branch of 11007 for Outswing units, testing the exterior
		' paint question for "Exterior painted all same color". Its swing test rules out overlap
		' with that Inswing branch, but not with 11007's Glass branches.
		QualificationsPassed = QualificationsPassed AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color")
		If QualificationsPassed Then
			'		Paint Exterior Color - Lookup
			Rule_34.SetLookupProperties(141, 166, "Paint Exterior Color")
			' Reads the Exterior Color answer as the lookup input, resolved with 166 to match
			' SetLookupProperties(141, 166, ...).
			ColorFinish_PaintColorAnswer = CSRuleVariableValue(Rule_34, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Action, "Color / Finish", "Exterior Color"))
			WindowInstructionValue = DataAccess.LookupAttribute(ColorFinish_PaintColorAnswer, String.Empty, String.Empty, "166")
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryLookupTableRule(52016, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "Paint Exterior Color")
		End If

		' ActionID 11009 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(11009, 0, 34, 0, 0, 0)
		'QV5_UnitType_SwingOrientationAnswer = "Inswing"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV5_UnitType_SwingOrientationAnswer, RuleSections.Qualification, "Unit Type", "Swing Orientation")) = "Inswing"
		' Rule 11009 requires "Interior painted different colors". Every branch of 11007 requires
		' "Interior painted all same color", so 11007 and 11009 never both pass for one window.
		QualificationsPassed = QualificationsPassed AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors")
		If QualificationsPassed Then
			'		Paint Interior Glass Moulding Color Code - Lookup
			Rule_34.SetLookupProperties(67, 87, "Paint Interior Glass Moulding Color Code")
			' When the interior is painted in different colours, the interior glass moulding
			' colour answer drives the lookup, with 87 matching SetLookupProperties(67, 87, ...).
			ColorFinish_PaintColorAnswer = CSRuleVariableValue(Rule_34, New RuleVariable("QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer, RuleSections.Action, "Color / Finish", "Interior Glass Moulding Paint Colors"))
			WindowInstructionValue = DataAccess.LookupAttribute(ColorFinish_PaintColorAnswer, String.Empty, String.Empty, "87")
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryLookupTableRule(11009, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "Paint Interior Glass Moulding Color Code")
		End If

		' ActionID 52019 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(52019, 0, 34, 0, 0, 0)
		'QV5_UnitType_SwingOrientationAnswer = "Outswing"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV5_UnitType_SwingOrientationAnswer, RuleSections.Qualification, "Unit Type", "Swing Orientation")) = "Outswing"
		' Rule 52019 requires "Exterior painted different colors", which excludes 52016's "all
		' same color" test, so at most one of the two passes.
		QualificationsPassed = QualificationsPassed AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors")
		If QualificationsPassed Then
			'		Paint Exterior GNP Moulding Color Code - Lookup
			Rule_34.SetLookupProperties(64, 84, "Paint Exterior GNP Moulding Color Code")
			' The exterior glass moulding colour answer is looked up with 84, matching
			' SetLookupProperties(64, 84, ...).
			ColorFinish_PaintColorAnswer = CSRuleVariableValue(Rule_34, New RuleVariable("QV12_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV12_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer, RuleSections.Action, "Color / Finish", "Exterior Glass Moulding Paint Colors"))
			WindowInstructionValue = DataAccess.LookupAttribute(ColorFinish_PaintColorAnswer, String.Empty, String.Empty, "84")
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryLookupTableRule(52019, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "Paint Exterior GNP Moulding Color Code")
		End If

		' ActionID 59006 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(59006, 0, 34, 0, 0, 0)
		'QV5_UnitType_SwingOrientationAnswer = "Inswing"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV5_UnitType_SwingOrientationAnswer, RuleSections.Qualification, "Unit Type", "Swing Orientation")) = "Inswing"
		' Rule 59006 groups as (Inswing AND Interior Color "White #137") OR (Exterior Color "White
		' #137" AND Outswing) OR (Paint Color "White #137"). Each orientation is paired with the
		' colour question for the side it tests.
		QualificationsPassed = QualificationsPassed AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV8_ColorFinish_InteriorColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV8_ColorFinish_InteriorColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Color")) = "White #137")
		' Inside the parentheses the colour comparison is evaluated first. With AndAlso, a
		' non-matching exterior colour means the swing answer is not read again.
		QualificationsPassed = QualificationsPassed OrElse (CSRuleVariableValue(Rule_34, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Qualification, "Color / Finish", "Exterior Color")) = "White #137" AndAlso (CSRuleVariableValue(Rule_34, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV5_UnitType_SwingOrientationAnswer, RuleSections.Qualification, "Unit Type", "Swing Orientation")) = "Outswing"))
		' This third branch ignores both swing and AssemblyID, so a matching Paint Color answer is
		' enough on its own.
		QualificationsPassed = QualificationsPassed OrElse (CSRuleVariableValue(Rule_34, New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV3_ColorFinish_PaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Paint Color")) = "White #137")
		If QualificationsPassed Then
			WindowInstructionValue = "P"
			' Appends instead of replacing. If the last lookup set the value to C it becomes "CP";
			' if only the opening default has fired it becomes "W141P". Any later rule that
			' assigns a value outright discards the suffix.
			ReturnValue &= WindowInstructionValue
			' The history entry receives the full appended value, for example "W141P", with "P" as
			' the added piece and the Appended action.
			AddHistoryLogEntryStandardValueRule(59006, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Component, "P")
		End If

		' ActionID 61334 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(61334, 0, 34, 0, 0, 0)
		'QV14_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" or "Low-E/Argon Vent"
		QualificationsPassed = AssemblyID = 20 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent"
		' Rules 61334 to 61337 share one qualification pattern and differ only in the AssemblyID
		' they require: 20 here (plus 66 for the sidelite branches), then 42, 43 and 44. The first
		' two branches compare the glazing method with the strings "Low E/Argon Vent" and "Clear
		' Vent".
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 20 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
		'QV15_DoorPanel_NovatechGlassNameAnswer
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 20 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0)
		' The glass-name branches are substring tests that ignore case, so a name containing
		' "q550" anywhere passes. IsNullOrEmpty is evaluated first, so an empty answer fails the
		' branch through AndAlso before IndexOf is reached.
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 20 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0)
		' "Elevation" may appear anywhere in the name. With InvariantCultureIgnoreCase, the
		' "ELEVATION" and "VENTING" spellings in the sidelite branches behave the same as these.
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 20 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV16_DoorPanel_SpecialtyGlassNameAnswer "Venting"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 20 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV17_DoorPanel_VerreSelectGlassNameAnswer = "Comboteck"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 20 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Verre Select Glass Name")) = "Comboteck")
		'QV19_SidelitePanel_SideliteNovatechGlassNameAnswer
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 66 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0)
		' The sidelite branches apply only when AssemblyID is 66 and read the sidelite questions
		' instead of the door panel ones. Of the four door rules, only 61334 has these branches.
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 66 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 66 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV19_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV19_SidelitePanel_SideliteNovatechGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Novatech Glass Name")).IndexOf("ELEVATION", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer "Venting"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 66 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Specialty Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Specialty Glass Name")).IndexOf("VENTING", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer = "Comboteck"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 66 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Verre Select Glass Name")) = "Comboteck")
		' Any single branch above, for AssemblyID 20 or 66, resets the value to "W141", discarding
		' earlier lookup results and any "P" suffix.
		If QualificationsPassed Then
			WindowInstructionValue = "W141"
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryStandardValueRule(61334, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "W141")
		End If
		' ActionID 61335 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(61335, 0, 34, 0, 0, 0)
		'QV14_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" or "Low-E/Argon Vent"
		QualificationsPassed = AssemblyID = 42 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent"
		' Rule 61335 runs the same door-panel tests as 61334 but only for AssemblyID 42. Because
		' AssemblyID is tested first in each branch, other assemblies skip the answer reads.
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 42 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
		'QV15_DoorPanel_NovatechGlassNameAnswer
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 42 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 42 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 42 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV16_DoorPanel_SpecialtyGlassNameAnswer "Venting"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 42 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV17_DoorPanel_VerreSelectGlassNameAnswer = "Comboteck"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 42 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Verre Select Glass Name")) = "Comboteck")

		' The four door rules require disjoint AssemblyID values (20 or 66, then 42, 43, 44), so
		' in any one call at most one of 61334 to 61337 can pass.
		If QualificationsPassed Then
			WindowInstructionValue = "W141"
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryStandardValueRule(61335, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "W141")
		End If

		' ActionID 61336 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(61336, 0, 34, 0, 0, 0)
		'QV14_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" or "Low-E/Argon Vent"

		QualificationsPassed = AssemblyID = 43 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent"
		' Rule 61336 applies the same door-panel tests for AssemblyID 43 only.
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 43 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
		'QV15_DoorPanel_NovatechGlassNameAnswer
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 43 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 43 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 43 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV16_DoorPanel_SpecialtyGlassNameAnswer "Venting"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 43 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV17_DoorPanel_VerreSelectGlassNameAnswer = "Comboteck"
		QualificationsPassed = QualificationsPassed OrElse AssemblyID = 43 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Verre Select Glass Name")) = "Comboteck"

		' The final OrElse above has no parentheses, but in VB AndAlso binds tighter than OrElse.
		' It still reads as QualificationsPassed OrElse (AssemblyID = 43 AndAlso Verre Select name
		' = "Comboteck").
		If QualificationsPassed Then
			WindowInstructionValue = "W141"
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryStandardValueRule(61336, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "W141")
		End If


		' ActionID 61337 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(61337, 0, 34, 0, 0, 0)
		'QV14_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" or "Low-E/Argon Vent"
		QualificationsPassed = AssemblyID = 44 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent"
		' Rule 61337 applies the same door-panel tests for AssemblyID 44 only. Its unparenthesized
		' final OrElse groups the same way as in 61336.
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 44 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV14_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV14_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Qualification, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
		'QV15_DoorPanel_NovatechGlassNameAnswer
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 44 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q470", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 44 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Q550", StringComparison.InvariantCultureIgnoreCase) >= 0)
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 44 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV15_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV15_DoorPanel_NovatechGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Novatech Glass Name")).IndexOf("Elevation", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV16_DoorPanel_SpecialtyGlassNameAnswer "Venting"
		QualificationsPassed = QualificationsPassed OrElse (AssemblyID = 44 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name"))) AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV16_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV16_DoorPanel_SpecialtyGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Specialty Glass Name")).IndexOf("Venting", StringComparison.InvariantCultureIgnoreCase) >= 0)
		'QV17_DoorPanel_VerreSelectGlassNameAnswer = "Comboteck"
		QualificationsPassed = QualificationsPassed OrElse AssemblyID = 44 AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV17_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV17_DoorPanel_VerreSelectGlassNameAnswer, RuleSections.Qualification, "Door Panel", "Verre Select Glass Name")) = "Comboteck"

		' As with the other door rules, a pass here replaces everything computed so far with
		' "W141".
		If QualificationsPassed Then
			WindowInstructionValue = "W141"
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryStandardValueRule(61337, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "W141")
		End If

		'ActionID 61932 - Add Component, SetID 0 - Window Specifications
		Rule_34.SetMainProperties(61932, 0, 0, 0, 0, 0)
		'QV22_DoorPanel_GlassMouldingAnswer = "Stainable Woodgrain Glass Moulding"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV22_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV22_DoorPanel_GlassMouldingAnswer, RuleSections.Qualification, "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding" OrElse CSRuleVariableValue(Rule_34, New RuleVariable("QV22_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV22_DoorPanel_GlassMouldingAnswer, RuleSections.Qualification, "Door Panel", "Glass Moulding")) = "Woodgrain PVC"
		' Rule 61932 is registered with set ID 0 rather than 34 and has no AssemblyID test. It
		' passes when either the door or the sidelite glass moulding answer is "Stainable
		' Woodgrain Glass Moulding" or "Woodgrain PVC", and each question is read up to twice,
		' once per accepted string.
		QualificationsPassed = QualificationsPassed OrElse CSRuleVariableValue(Rule_34, New RuleVariable("QV23_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV23_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding" OrElse CSRuleVariableValue(Rule_34, New RuleVariable("QV23_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV23_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Qualification, "Sidelite Panel", "Sidelite Glass Moulding")) = "Woodgrain PVC"
		' Unlike the other blocks, the new value comes from
		' GetWindowInstructionValue_Case34_R61932. That helper receives the current ReturnValue,
		' the configured Rule_34 and the window answers, and whatever it returns becomes the
		' running value.
		If QualificationsPassed Then
			'		The Requested Answer for Question GlassMoulding is Stainable Woodgrain Glass Moulding or Woodgrain PVC.
			'		The Requested Answer for Question SidelitePanel_SideliteGlassMoulding is Stainable Woodgrain Glass Moulding or Woodgrain PVC.
			ReturnValue = GetWindowInstructionValue_Case34_R61932(AssemblyID, InstructionID, ReturnValue, Rule_34, WindowInfo_Case34)
		End If

		' ActionID 62034 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(62034, 0, 34, 0, 0, 0)
		'QV6_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors"
		'QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "No Paint"
		'QV27_UnitType_SlabMaterialAnswer = "Fiberglass"
		'QV6_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color"
		'QV30_ColorFinish_InteriorFiberglassSlabPaintingAnswer <> "Paint"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV11_ColorFinish_InteriorGlassMouldingPaintColorsAnswer, RuleSections.Qualification, "Color / Finish", "Interior Glass Moulding Paint Colors")) = "No Paint"
		' Rule 62034 groups as (interior painted different colors AND interior glass moulding "No
		' Paint") OR (Fiberglass slab AND interior painted all same color AND slab painting answer
		' not "Paint"). The <> test also passes for an empty answer, so an unanswered
		' slab-painting question does not block the second branch.
		QualificationsPassed = QualificationsPassed OrElse (CSRuleVariableValue(Rule_34, New RuleVariable("QV27_UnitType_SlabMaterialAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV27_UnitType_SlabMaterialAnswer, RuleSections.Qualification, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV6_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV6_ColorFinish_InteriorPaintColorAnswer, RuleSections.Qualification, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV30_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV30_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.Qualification, "Color / Finish", "Interior Fiberglass Slab Painting")) <> "Paint")

		' A pass resets the value to "W141", overwriting lookup colours, "P" suffixes and the
		' result from the R61932 helper.
		If QualificationsPassed Then
			WindowInstructionValue = "W141"
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryStandardValueRule(62034, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "W141")
		End If

		' ActionID 76054 - Add Component, SetID 34 - Window Specifications
		Rule_34.SetMainProperties(76054, 0, 34, 0, 0, 0)
		'QV31_UnitType_FiberglassDoorTextureAnswer = "Woodgrain Mahogany"
		'QV26_ColorFinish_StainingmodeAnswer = "No Staining"
		'QV2_ColorFinish_PaintAnswer = "No" or "Exterior"
		QualificationsPassed = CSRuleVariableValue(Rule_34, New RuleVariable("QV31_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV31_UnitType_FiberglassDoorTextureAnswer, RuleSections.Qualification, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Mahogany" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV26_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV26_ColorFinish_StainingmodeAnswer, RuleSections.Qualification, "Color / Finish", "Staining mode")) = "No Staining" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV2_ColorFinish_PaintAnswer, RuleSections.Qualification, "Color / Finish", "Paint")) = "No"
		' Both branches of rule 76054 need texture "Woodgrain Mahogany" and "No Staining". They
		' differ only in the Paint answer: "No" in the line above and "Exterior" here. A window
		' whose Paint answer is "Yes (Exterior and Interior Same)" therefore never receives
		' "ST-05D".
		QualificationsPassed = QualificationsPassed OrElse (CSRuleVariableValue(Rule_34, New RuleVariable("QV31_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV31_UnitType_FiberglassDoorTextureAnswer, RuleSections.Qualification, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Mahogany" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV26_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV26_ColorFinish_StainingmodeAnswer, RuleSections.Qualification, "Color / Finish", "Staining mode")) = "No Staining" AndAlso CSRuleVariableValue(Rule_34, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionAnswer, WindowInfo_Case34.QV2_ColorFinish_PaintAnswer, RuleSections.Qualification, "Color / Finish", "Paint")) = "Exterior")
		If QualificationsPassed Then
			' This is the last rule, so a pass fixes the returned value at "ST-05D" whatever
			' happened earlier, including door-panel "W141" resets and "P" suffixes.
			WindowInstructionValue = "ST-05D"
			ReturnValue = WindowInstructionValue
			AddHistoryLogEntryStandardValueRule(76054, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Component, "ST-05D")
		End If

		' Traced example: an Inswing window with Paint "No", interior painted all same color,
		' Interior Color "White #137" and AssemblyID 42 with glazing "Clear Vent". The value goes
		' from "W141" to lookup result C (11007), then "CP" (59006), then "W141" (61335). "W141"
		' is returned unless 61932's helper, 62034 or 76054 changes it.
		Return ReturnValue
	End Function
#End Region

End Class
