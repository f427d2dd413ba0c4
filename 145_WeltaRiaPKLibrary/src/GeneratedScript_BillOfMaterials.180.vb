' Builds one text instruction value for a window's assembly by appending code segments in a fixed
' order, and records each append in the BOM history log under its own rule number. First come the
' dimensions, "H-" plus the Glass Moulding Width, "X" and the Glass Moulding Height, all read from
' the current assembly. Next come shape codes taken from the glass size answer, then the literal
' "-IGM-W-", then codes for the glass moulding answer, and last an optional "-UNUSED" suffix.
' Non-garage products read door panel answers, while garage door products read sidelite panel
' answers. A single reused BOMRule and WindowInfo object carry the context through every step.
Imports System.Math
Imports System.Data.OleDb

Imports WeltaRia.WindowCalculations
Imports WeltaRia.QuoteDefaults
Imports WeltaRia.VSAOptions
Imports WeltaRia.BOMDefaults


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the instruction value for instruction case 1054, built from the window's question
    ''' answers and sibling assembly values. Example: a non-garage window with door glass size "Half
    ''' Moon" and door moulding "PVC Interior / Aluminum Ext", whose width and height lookups return
    ''' "22.5" and "36", yields "H-22.5X36HM-IGM-W-CPVC", provided no sidelite moulding answer
    ''' triggers the suffix.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1054(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' The function name is the accumulator. Every later block appends to it, so the first
        ' segment must assign a value before any append runs.
        GetWindowInstructionValue_Case1054 = String.Empty
        Dim varWindow As AWindow = SourceWindow
        Dim ConfigWrapping As MIREVELWrapping = Nothing
        Dim ConfigGrilleApp As AGrilleApp = Nothing
        ConfigWrapping = varWindow.ParentWrapping
        ConfigGrilleApp = varWindow.Grilleapp
        ' One BOMRule instance is reused for every condition below. Its window, wrapping and
        ' grille app are set once here, and only its main properties are reset per block.
        Dim CurrentRule As New BOMRule
        CurrentRule.Window = varWindow
        CurrentRule.Wrapping = ConfigWrapping
        CurrentRule.GrilleApp = ConfigGrilleApp
        Dim ValueAddition As String = String.Empty
        Dim ConditionMet As Boolean
        ' Holds the product type and the question-variable keys that the conditions read. It also
        ' carries the cached result of the custom glass-moulding condition, so that condition runs
        ' at most once within this call.
        Dim WindowInfo_WNAIV1054 As New WindowInfo_WNAIV1054(varWindow)
        ' The same lookup attributes serve both the current-assembly dimension lookups and the
        ' parameter for the custom condition near the end.
        Dim BOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' This block has no real condition, so the dimension prefix is always produced. As a
        ' result, the returned value always starts with "H-".
        ConditionMet = True
        If ConditionMet Then
            ValueAddition = "H-"
            GetWindowInstructionValue_Case1054 = ValueAddition
            ' The first entry is logged as ActionIsValue because it sets the value. Every later
            ' entry uses ActionIsAddValue because it appends, and each logs the value accumulated
            ' so far.
            AddHistoryLogEntryStandardValueRule(80640, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsValue, BomHistoryTargets.TargetIsInstructionValue, "H-")
            ' Width and height are read from the current assembly's other instructions. Their text
            ' is appended as returned, with "X" between them.
            ValueAddition = GetOtherAssemblyInstructionValue(BOMLookupRoutineAttributes, "Current Assembly", "Glass Moulding Width")
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryVirtualFunctionRule(80637, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Width")
            ValueAddition = "X"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80638, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "X")
            ValueAddition = GetOtherAssemblyInstructionValue(BOMLookupRoutineAttributes, "Current Assembly", "Glass Moulding Height")
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryVirtualFunctionRule(80639, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Height")
        End If

        ' Before the answers are read, the rule is reloaded with this block's rule number, the
        ' same number used in its history entry, so each lookup runs under the matching rule.
        CurrentRule.SetMainProperties(80649, 0, 1054, 0, 0, 0)
        ' Non-garage products test the door panel glass size. The match is a case-insensitive
        ' substring search, not an equality check, so "round top arch" matches here and also in
        ' the "Arch" block below. The IsNullOrEmpty guard keeps IndexOf from being called on a
        ' missing answer.
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size")).IndexOf("Round Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        ' The fallback can only succeed for garage door products, and it reads the sidelite glass
        ' size instead. The two tests are mutually exclusive by product type, so exactly one
        ' panel's answer decides each shape code.
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        ' Shape codes are not exclusive. Every code whose text occurs in the answer is appended,
        ' in the order RT, HM, OV, CT, ST, AR.
        If ConditionMet Then
            ValueAddition = "RT"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80649, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "RT")
        End If

        CurrentRule.SetMainProperties(80650, 0, 1054, 0, 0, 0)
        ' Same door-or-sidelite pattern as the Round Top block, matching "Half Moon".
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size")).IndexOf("Half Moon", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half Moon", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If ConditionMet Then
            ValueAddition = "HM"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80650, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "HM")
        End If

        CurrentRule.SetMainProperties(80651, 0, 1054, 0, 0, 0)
        ' Because the search ignores case, the upper-case "OVAL" still matches answers written as
        ' "Oval".
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size")).IndexOf("OVAL", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("OVAL", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If ConditionMet Then
            ValueAddition = "OV"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80651, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "OV")
        End If

        CurrentRule.SetMainProperties(80652, 0, 1054, 0, 0, 0)
        ' Same pattern, matching "Camber Top" to append "CT".
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size")).IndexOf("Camber Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If ConditionMet Then
            ValueAddition = "CT"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80652, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "CT")
        End If

        CurrentRule.SetMainProperties(80653, 0, 1054, 0, 0, 0)
        ' Same pattern, matching "Scroll Top" to append "ST".
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size")).IndexOf("Scroll Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If ConditionMet Then
            ValueAddition = "ST"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80653, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "ST")
        End If

        CurrentRule.SetMainProperties(80654, 0, 1054, 0, 0, 0)
        ' "Arch" is a short substring, so it matches any answer that contains it, including longer
        ' shape names. In that case "AR" is appended after any earlier code that also matched.
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV2_DoorPanel_GlassSizeAnswer, RuleSections.rsNone, "Door Panel", "Glass Size")).IndexOf("Arch", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Arch", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If ConditionMet Then
            ValueAddition = "AR"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80654, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "AR")
        End If

        ' This block is unconditional and sits between the shape codes and the moulding codes, so
        ' every result contains "-IGM-W-" at this point. Moving it would change where the codes
        ' land in the output string.
        ConditionMet = True
        If ConditionMet Then
            ValueAddition = "-IGM-"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(80655, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "-IGM-")
            ValueAddition = "W-"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(81179, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "W-")
        End If

        CurrentRule.SetMainProperties(81175, 0, 1054, 0, 0, 0)
        ' From here on, the moulding conditions compare the whole answer with "=" instead of
        ' searching for a substring. A non-garage product reads the door panel moulding, and a
        ' garage door reads the sidelite moulding.
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior"
        If Not ConditionMet Then
            ' The four alternatives cover two panel types times two accepted moulding answers.
            ' Whichever one succeeds first stops the rest, and "C" is appended once at most.
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior"
        End If
        If Not ConditionMet Then
            ' "PVC Interior / Aluminum Ext" also earns "C", first for the garage door sidelite
            ' here and then for the non-garage door panel below.
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / Aluminum Ext"
        End If
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) = "PVC Interior / Aluminum Ext"
        End If
        ' A single "C" is appended whichever of the four alternatives matched.
        If ConditionMet Then
            ValueAddition = "C"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(81175, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "C")
        End If

        CurrentRule.SetMainProperties(81176, 0, 1054, 0, 0, 0)
        ' "M" is appended only for an exact "Contemporary PVC" answer on the panel selected by
        ' product type.
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) = "Contemporary PVC"
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary PVC"
        End If
        If ConditionMet Then
            ValueAddition = "M"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(81176, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "M")
        End If

        CurrentRule.SetMainProperties(81177, 0, 1054, 0, 0, 0)
        ' This trailing "W" is a moulding code, separate from the "W-" added in the fixed
        ' separator. A woodgrain window therefore shows "-W-W" in sequence.
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding"
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding"
        End If
        If ConditionMet Then
            ValueAddition = "W"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(81177, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "W")
        End If

        CurrentRule.SetMainProperties(81178, 0, 1054, 0, 0, 0)
        ' This is an inequality, so an empty or missing answer also passes. Together with the Flat
        ' Resin block below, exactly one of "PVC" or "FLR" is appended for every window. For
        ' example, a non-garage door with "Contemporary PVC" gets "MPVC", and one with "Flat Resin
        ' Glass Moulding" gets "FLR".
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) <> "Flat Resin Glass Moulding"
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Flat Resin Glass Moulding"
        End If
        If ConditionMet Then
            ValueAddition = "PVC"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(81178, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "PVC")
        End If

        CurrentRule.SetMainProperties(81332, 0, 1054, 0, 0, 0)
        ' This is the exact complement of the previous block for the same panel, which is why
        ' "PVC" and "FLR" never appear together.
        ConditionMet = WindowInfo_WNAIV1054.iPType <> ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) = "Flat Resin Glass Moulding"
        If Not ConditionMet Then
            ConditionMet = WindowInfo_WNAIV1054.iPType = ProductTypes.ptGarageDoor AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) = "Flat Resin Glass Moulding"
        End If
        If ConditionMet Then
            ValueAddition = "FLR"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(81332, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "FLR")
        End If

        ' Unlike the earlier blocks, this one does not test the product type. Both the door panel
        ' answer and the sidelite answer are consulted, whatever the product is.
        CurrentRule.SetMainProperties(85643, 0, 1054, 0, 0, 0)
        ' Both conditions must hold: the door moulding answer must be "PVC Interior / PVC
        ' Exterior", and the custom condition must report that glass moulding is included.
        ConditionMet = CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.rsNone, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior"
        If ConditionMet Then
            ' The NotSet flag acts as a lazy cache. The custom condition is evaluated only the
            ' first time it is needed, and the flag is then cleared so the stored result is
            ' reused.
            If WindowInfo_WNAIV1054.CFNotSet_IsGlassMouldingIncluded Then
                WindowInfo_WNAIV1054.CF_IsGlassMouldingIncluded = CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
                WindowInfo_WNAIV1054.CFNotSet_IsGlassMouldingIncluded = False
            End If
            ConditionMet = WindowInfo_WNAIV1054.CF_IsGlassMouldingIncluded
        End If
        ' The sidelite check also runs when the door answer matched but the custom condition was
        ' false. If the sidelite answer matches too, the cached false is reused and the suffix is
        ' still skipped.
        If Not ConditionMet Then
            ConditionMet = CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.rvtQuestionVariable, WindowInfo_WNAIV1054.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.rsNone, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior"
            If ConditionMet Then
                If WindowInfo_WNAIV1054.CFNotSet_IsGlassMouldingIncluded Then
                    WindowInfo_WNAIV1054.CF_IsGlassMouldingIncluded = CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
                    WindowInfo_WNAIV1054.CFNotSet_IsGlassMouldingIncluded = False
                End If
                ConditionMet = WindowInfo_WNAIV1054.CF_IsGlassMouldingIncluded
            End If
        End If
        ' The suffix is appended last, so it is always the final segment of the returned value
        ' when present.
        If ConditionMet Then
            ValueAddition = "-UNUSED"
            GetWindowInstructionValue_Case1054 = GetWindowInstructionValue_Case1054 & ValueAddition
            AddHistoryLogEntryStandardValueRule(85643, GetWindowInstructionValue_Case1054, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionIsAddValue, BomHistoryTargets.TargetIsInstructionValue, "-UNUSED")
        End If

    End Function
End Class
