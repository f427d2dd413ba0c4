' Works out bill-of-materials instruction values for a window by running an ordered list of rules,
' where each matching rule overwrites the running result, so the last rule that matches wins. The
' Case entry points build a BOMRule bound to the window, its parent wrapping and its grille app.
' They also take a case-specific WindowInfo snapshot of the window's properties and then test
' rules against it. Some rules hand the current result to a helper, which returns it either
' unchanged or replaced. Each assignment is logged through an AddHistoryLogEntry call with its
' rule id and new value, so one evaluation can leave several entries that trace how the final
' value was reached.
Imports System.Math
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInstruction Value Determination Methods"

#Region "Case1001"

    ''' <summary>
    ''' Applies three size-limited rules for instruction 1001 on top of the value the caller passes
    ''' in as rc. A 2-panel door gets "E", a 4-panel door gets "D", and a 3-panel door with a center
    ''' operating panel gets "C". Because the checks run in order and each one overwrites rc, a
    ''' later match replaces an earlier one.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1001_R76146(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1001) As String
        ' Holds the value chosen by the rule that just matched; rc carries the result forward to
        ' the return.
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean

        ' Both limits are inclusive. For example, a 2-panel door 70 wide and 81 high passes (70 <=
        ' 70.375 and 81 <= 81.188) and becomes "E". A door 70.4 wide fails, so rc stays as passed
        ' in.
        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV1_FrameWidthValue <= 70.375F AndAlso winProps.DV2_FrameHeightValue <= 81.188F
        If bRuleMet Then
            ResultValue = "E"
            ' rc is passed ByVal, so this assignment changes only the local copy, and the caller
            ' sees the new value only through the return value.
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76145, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "E")
        End If

        ' This rule has no width limit, so only the height decides. A 4-panel door 81.188 high
        ' gets "D", but one 81.2 high keeps the incoming value.
        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor4Panel AndAlso winProps.DV2_FrameHeightValue <= 81.188F
        If bRuleMet Then
            ResultValue = "D"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76151, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "D")
        End If

        ' Called with the rule id before CSRuleVariableValue is used to read the question answer.
        ' The same id is then passed to the history log when the rule matches.
        oRule.SetMainProperties(76147, 0, 1001, 0, 0, 0)
        ' The two OrElse branches differ only in the expected answer, so a 3-panel door up to
        ' 125.125 by 81.188 gets "C" when the answer is either "Center Panel Operating Left" or
        ' "Center Panel Operating Right". AndAlso short-circuits, so the answer is looked up only
        ' after the type and size tests pass.
        bRuleMet = (winProps.iPType = ProductTypes.SlidingPatioDoor3Panel AndAlso winProps.DV1_FrameWidthValue <= 125.125F AndAlso winProps.DV2_FrameHeightValue <= 81.188F AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse
            (winProps.iPType = ProductTypes.SlidingPatioDoor3Panel AndAlso winProps.DV1_FrameWidthValue <= 125.125F AndAlso winProps.DV2_FrameHeightValue <= 81.188F AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        If bRuleMet Then
            ResultValue = "C"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76147, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "C")
        End If

        ' If no rule matched, this is the rc value the caller passed in.
        Return rc
    End Function

    ''' <summary>
    ''' Works out instruction 1001's letter from panel count and size, overwriting the caller's rc
    ''' on each match. Any 2-panel door gets "A" or "B", because the two 2-panel rules are exact
    ''' complements of each other. 3-panel doors may get "C" and 4-panel doors may get "D".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1001_R76149(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1001) As String
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean

        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV1_FrameWidthValue <= 70.375F AndAlso winProps.DV2_FrameHeightValue <= 81.188F
        If bRuleMet Then
            ResultValue = "A"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76152, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "A")
        End If

        ' This rule is true exactly when the "A" rule above is false for a 2-panel door. For
        ' example, a door 72 wide and 80 high fails "A" (72 > 70.375) and gets "B" here.
        bRuleMet = (winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV2_FrameHeightValue > 81.188F) OrElse
            (winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV1_FrameWidthValue > 70.375F)
        If bRuleMet Then
            ResultValue = "B"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76153, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "B")
        End If

        ' Sets the rule id before the question lookups below. The value logged for "C" uses this
        ' same id.
        oRule.SetMainProperties(76148, 0, 1001, 0, 0, 0)
        ' A 3-panel door gets "C" only if it is within 125.125 by 81.188 and the operating panel
        ' answer is one of the two center-panel values; any other answer leaves rc unchanged.
        bRuleMet = (winProps.iPType = ProductTypes.SlidingPatioDoor3Panel AndAlso winProps.DV1_FrameWidthValue <= 125.125F AndAlso winProps.DV2_FrameHeightValue <= 81.188F AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse
            (winProps.iPType = ProductTypes.SlidingPatioDoor3Panel AndAlso winProps.DV1_FrameWidthValue <= 125.125F AndAlso winProps.DV2_FrameHeightValue <= 81.188F AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Questions, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        If bRuleMet Then
            ResultValue = "C"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76148, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "C")
        End If

        ' A 4-panel door taller than 81.188 matches nothing in this method and keeps the incoming
        ' rc.
        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor4Panel AndAlso winProps.DV2_FrameHeightValue <= 81.188F
        If bRuleMet Then
            ResultValue = "D"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76150, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "D")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Gives each sliding patio door type its own letter: "J" or "K" for 2-panel, "L" for 3-panel
    ''' and "M" for 4-panel. Other types keep the rc the caller passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1001_R76157(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1001) As String
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean

        ' These limits are the whole numbers 70 and 81, not the fractional limits the other
        ' methods use. A 2-panel door 70.2 wide therefore fails here (70.2 > 70) and gets "K" from
        ' the next rule.
        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV1_FrameWidthValue <= 70 AndAlso winProps.DV2_FrameHeightValue <= 81
        If bRuleMet Then
            ResultValue = "J"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76156, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "J")
        End If

        ' This is the exact complement of the "J" test for 2-panel doors, so every 2-panel door
        ' ends up with "J" or "K".
        bRuleMet = (winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV1_FrameWidthValue > 70) OrElse
            (winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV2_FrameHeightValue > 81)
        If bRuleMet Then
            ResultValue = "K"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76158, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "K")
        End If

        ' Matches any 3-panel door whatever its size. No question answer is read, so no
        ' SetMainProperties call is needed before it.
        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor3Panel
        If bRuleMet Then
            ResultValue = "L"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76159, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "L")
        End If

        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor4Panel
        If bRuleMet Then
            ResultValue = "M"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76160, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "M")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Has a single rule. A 2-panel door up to 70.375 wide and 83.5 high gets "H", and every other
    ''' door gets back the rc passed in. The height limit is 83.5, looser than the 81.188 used by
    ''' the other Case1001 rules, so a 2-panel door 82 high still gets "H".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1001_R76155(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1001) As String
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean

        bRuleMet = winProps.iPType = ProductTypes.SlidingPatioDoor2Panel AndAlso winProps.DV1_FrameWidthValue <= 70.375F AndAlso winProps.DV2_FrameHeightValue <= 83.5F
        If bRuleMet Then
            ResultValue = "H"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(76154, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "H")
        End If

        Return rc
    End Function

#End Region

#Region "Case988"

    ''' <summary>
    ''' Works out the value of instruction 988 for a window. It starts from "Standard", replaces
    ''' that with the product branding answer when it is one of the listed brands, and gives series
    ''' 6 with "Standard" branding the value "SDI-BV". It then forces "Standard" back for
    ''' liquidation units and for the two listed part numbers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case988(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myWindow As AWindow
        Dim myWrapping As MIREVELWrapping
        Dim myGrilleApp As AGrilleApp
        Dim rc As String = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing
        ' The rule object needs the window's parent wrapping and grille app before any rule
        ' variable is read through it.
        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        ' A new BOMRule is created for each call, and only this method's rules use it.
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = myWindow
        oRule.Wrapping = myWrapping
        oRule.GrilleApp = myGrilleApp
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean
        'Window variable properties need to be captured in the stub function already
        Dim oWindowProps As WindowInfo_WNAIV988 = New WindowInfo_WNAIV988(myWindow)

        'Assign QSP Defined Standards
        bRuleMet = True
        ' bRuleMet is always True here, so every window starts with "Standard" and a history entry
        ' for it. Later rules overwrite it only when they match.
        If bRuleMet Then
            ResultValue = "Standard"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74354, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Standard")
        End If

        ' Each branding check resets the rule id first, so the lookup and the history entry for
        ' "Nuance", "Oreana", "Classic" and "Omega" carry their own ids.
        oRule.SetMainProperties(74355, 0, 988, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, oWindowProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Questions, "Unit Type", "Product Branding")) = "Nuance"
        If bRuleMet Then
            ResultValue = "Nuance"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74355, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Nuance")
        End If

        oRule.SetMainProperties(74357, 0, 988, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, oWindowProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Questions, "Unit Type", "Product Branding")) = "Oreana"
        If bRuleMet Then
            ResultValue = "Oreana"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74357, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Oreana")
        End If

        oRule.SetMainProperties(74373, 0, 988, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, oWindowProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Questions, "Unit Type", "Product Branding")) = "Classic"
        If bRuleMet Then
            ResultValue = "Classic"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74373, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Classic")
        End If

        oRule.SetMainProperties(74358, 0, 988, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, oWindowProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Questions, "Unit Type", "Product Branding")) = "Omega"
        If bRuleMet Then
            ResultValue = "Omega"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74358, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Omega")
        End If

        oRule.SetMainProperties(74372, 0, 988, 0, 0, 0)
        ' Needs both series 6 and the branding answer "Standard". Branding "Standard" in any other
        ' series leaves the "Standard" default unchanged.
        bRuleMet = oWindowProps.iSeriesID = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, oWindowProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.Questions, "Unit Type", "Product Branding")) = "Standard"
        If bRuleMet Then
            ResultValue = "SDI-BV"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74372, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "SDI-BV")
        End If

        oRule.SetMainProperties(79786, 0, 988, 0, 0, 0)
        ' This runs after the branding rules, so liquidation wins. For example, branding "Nuance"
        ' with liquidation "Yes" first becomes "Nuance" and then "Standard", and both assignments
        ' are logged.
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_LiquidationAnswer", RuleVariableTypes.Text, oWindowProps.QV3_UnitType_LiquidationAnswer, RuleSections.Questions, "Unit Type", "Liquidation")) = "Yes"
        If bRuleMet Then
            ResultValue = "Standard"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(79786, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Standard")
        End If

        oRule.SetMainProperties(79759, 0, 988, 0, 0, 0)
        ' The part number answer is compared with two exact strings. Only an exact match resets
        ' the value to "Standard", and because this is the last rule it overrides anything set
        ' above.
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV5_Parts_PartNumberStringValue", RuleVariableTypes.Text, oWindowProps.QV5_Parts_PartNumberStringValue, RuleSections.Questions, "Parts", "Part Number")) = "P567-6GLT2-" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV5_Parts_PartNumberStringValue", RuleVariableTypes.Text, oWindowProps.QV5_Parts_PartNumberStringValue, RuleSections.Questions, "Parts", "Part Number")) = "P667-6GLT2-"
        If bRuleMet Then
            ResultValue = "Standard"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(79759, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Standard")
        End If

        ' This method's rules always leave a non-empty value, because the first rule always sets
        ' "Standard".
        Return rc
    End Function

#End Region

#Region "Case987"

    ''' <summary>
    ''' Sorts a window into "Hinge" or "Slider" for instruction 987 by its series id, then uses
    ''' "Components" for Parts products with either of the two listed part numbers. These hinge and
    ''' slider series sets are the same ones Case985 uses to choose its hinge and slider helpers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case987(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myWindow As AWindow
        Dim myWrapping As MIREVELWrapping
        Dim myGrilleApp As AGrilleApp
        Dim rc As String = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing
        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = myWindow
        oRule.Wrapping = myWrapping
        oRule.GrilleApp = myGrilleApp
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean
        'Window variable properties need to be captured in the stub function already
        Dim oWindowProps As WindowInfo_WNAIV987 = New WindowInfo_WNAIV987(myWindow)

        'Assign QSP Defined Standards
        bRuleMet = oWindowProps.iSeriesID = 20 OrElse oWindowProps.iSeriesID = 16 OrElse oWindowProps.iSeriesID = 14 OrElse oWindowProps.iSeriesID = 13
        ' Series 13, 14, 16 and 20 are the hinge group. They are tested with integer equality,
        ' with no range.
        If bRuleMet Then
            ResultValue = "Hinge"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74365, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Hinge")
        End If

        ' The slider group has eleven series ids listed one by one. A series id in neither group,
        ' and not matched by the Parts rule, leaves rc as String.Empty.
        bRuleMet = oWindowProps.iSeriesID = 1 OrElse oWindowProps.iSeriesID = 2 OrElse oWindowProps.iSeriesID = 19 OrElse oWindowProps.iSeriesID = 18 OrElse
            oWindowProps.iSeriesID = 5 OrElse oWindowProps.iSeriesID = 6 OrElse oWindowProps.iSeriesID = 4 OrElse oWindowProps.iSeriesID = 22 OrElse
            oWindowProps.iSeriesID = 21 OrElse oWindowProps.iSeriesID = 23 OrElse oWindowProps.iSeriesID = 24
        If bRuleMet Then
            ResultValue = "Slider"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74366, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Slider")
        End If

        oRule.SetMainProperties(79760, 0, 987, 0, 0, 0)
        ' Both branches require a Parts product type and differ only in the part number string.
        ' Because of AndAlso, the part number is never read for windows that are not Parts
        ' products.
        bRuleMet = (oWindowProps.iPType = ProductTypes.Parts AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Parts_PartNumberStringValue", RuleVariableTypes.Text, oWindowProps.QV2_Parts_PartNumberStringValue, RuleSections.Questions, "Parts", "Part Number")) = "P567-6GLT2-") OrElse
            (oWindowProps.iPType = ProductTypes.Parts AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Parts_PartNumberStringValue", RuleVariableTypes.Text, oWindowProps.QV2_Parts_PartNumberStringValue, RuleSections.Questions, "Parts", "Part Number")) = "P667-6GLT2-")
        If bRuleMet Then
            ResultValue = "Components"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(79760, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Components")
        End If

        ' Returns String.Empty when the series id is in neither list and the Parts rule does not
        ' match.
        Return rc
    End Function

#End Region

#Region "Case985"

    ''' <summary>
    ''' Works out the instruction 985 value for a window. It starts from the result of
    ''' GetWindowSeries, then overrides it by series id: "Bellevue", "Renaissance", "Odyssey" or
    ''' "BelleVue Prestige". After that, the slider or hinge helper may replace the value again, and
    ''' a part number match sets "Thermos" last. Each later step can overwrite an earlier one, so
    ''' the order of the blocks decides the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case985(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myWindow As AWindow
        Dim myWrapping As MIREVELWrapping
        Dim myGrilleApp As AGrilleApp
        Dim rc As String = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing
        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = myWindow
        oRule.Wrapping = myWrapping
        oRule.GrilleApp = myGrilleApp
        Dim ResultValue As String = String.Empty
        Dim bRuleMet As Boolean
        'Window variable properties need to be captured in the stub function already
        Dim oWindowProps As WindowInfo_WNAIV985 = New WindowInfo_WNAIV985(myWindow)
        ' Built from the source window and assembly id. GetWindowSeries uses it, and it is also
        ' passed to both helpers.
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Assign QSP Defined Standards
        bRuleMet = True
        If bRuleMet Then
            ' This is the only value here that does not come from a fixed string. Whatever
            ' GetWindowSeries returns becomes the starting value for every window.
            ResultValue = GetWindowSeries(oAttributes)
            rc = ResultValue
            ' Logged as a virtual function rule under the name "Get Window Series", with an empty
            ' argument array, not as a standard value.
            AddHistoryLogEntryVirtualFunctionRule(74359, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Get Window Series", New String() {})
        End If

        ' For example, series 23 changes the GetWindowSeries result to "Bellevue". The slider
        ' helper below can still replace it.
        bRuleMet = oWindowProps.iSeriesID = 6 OrElse oWindowProps.iSeriesID = 23
        If bRuleMet Then
            ResultValue = "Bellevue"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74367, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Bellevue")
        End If

        bRuleMet = oWindowProps.iSeriesID = 22
        If bRuleMet Then
            ResultValue = "Renaissance"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(89158, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Renaissance")
        End If

        bRuleMet = oWindowProps.iSeriesID = 21
        If bRuleMet Then
            ResultValue = "Odyssey"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(89159, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Odyssey")
        End If

        ' Series 19 and 24 are also in the slider group below. Their "BelleVue Prestige" value can
        ' therefore be replaced by the helper, for instance with "SLIDER LIQUIDATION" when the
        ' liquidation answer is "Yes".
        bRuleMet = oWindowProps.iSeriesID = 19 OrElse oWindowProps.iSeriesID = 24
        If bRuleMet Then
            ResultValue = "BelleVue Prestige"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(80088, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "BelleVue Prestige")
        End If

        ' This is the same eleven-series slider group as in Case987. Each of the named series
        ' above is in it, so every series given a name here is also passed to the slider helper.
        bRuleMet = oWindowProps.iSeriesID = 1 OrElse oWindowProps.iSeriesID = 2 OrElse oWindowProps.iSeriesID = 19 OrElse oWindowProps.iSeriesID = 18 OrElse
            oWindowProps.iSeriesID = 5 OrElse oWindowProps.iSeriesID = 6 OrElse oWindowProps.iSeriesID = 4 OrElse oWindowProps.iSeriesID = 21 OrElse
            oWindowProps.iSeriesID = 22 OrElse oWindowProps.iSeriesID = 23 OrElse oWindowProps.iSeriesID = 24
        If bRuleMet Then
            ' The current rc goes in and comes back either unchanged or replaced, which keeps the
            ' overwrite-in-order behaviour across the helper call.
            rc = GetWindowInstructionValue_Case985_R74394(AssemblyID, InstructionID, rc, oRule, oWindowProps, oAttributes)
        End If

        ' Hinge series are handed to the hinge helper, which receives the current rc, the rule,
        ' the properties and the attributes in the same way as the slider helper.
        bRuleMet = oWindowProps.iSeriesID = 14 OrElse oWindowProps.iSeriesID = 13 OrElse oWindowProps.iSeriesID = 20 OrElse oWindowProps.iSeriesID = 16
        If bRuleMet Then
            rc = GetWindowInstructionValue_Case985_R74376(AssemblyID, InstructionID, rc, oRule, oWindowProps, oAttributes)
        End If

        oRule.SetMainProperties(79761, 0, 985, 0, 0, 0)
        ' This runs last, so a matching part number ends as "Thermos" whatever the series rules
        ' set before it.
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV10_Parts_PartNumberStringValue", RuleVariableTypes.Text, oWindowProps.QV10_Parts_PartNumberStringValue, RuleSections.Questions, "Parts", "Part Number")) = "P567-6GLT2-" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV10_Parts_PartNumberStringValue", RuleVariableTypes.Text, oWindowProps.QV10_Parts_PartNumberStringValue, RuleSections.Questions, "Parts", "Part Number")) = "P667-6GLT2-"
        If bRuleMet Then
            ResultValue = "Thermos"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(79761, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "Thermos")
        End If

        ' Because the first rule always assigns the GetWindowSeries result, the value returned is
        ' at least that unless a later rule replaces it.
        Return rc
    End Function


    ''' <summary>
    ''' Slider-series rules for instruction 985. Windows that are not complete units, and Parts
    ''' products, become "PARTS SLIDER", and a liquidation answer of "Yes" wins over both with
    ''' "SLIDER LIQUIDATION". If none of these match, the series name set by the caller is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case985_R74394(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV985, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ResultValue As String = String.Empty
        oRule.SetMainProperties(74393, 0, 985, 0, 0, 0)
        ' This is negated, so any answer other than exactly "Complete Unit" matches, including a
        ' blank one. For example, a complete unit with liquidation "No" keeps the caller's series
        ' name.
        Dim bRuleMet As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Questions, "Unit Type", "Unit Type")) = "Complete Unit")
        If bRuleMet Then
            ResultValue = "PARTS SLIDER"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74393, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "PARTS SLIDER")
        End If

        ' Gives the same "PARTS SLIDER" value as the rule above but logs it under its own rule id.
        ' A Parts product that is also not a complete unit is logged twice.
        bRuleMet = winProps.iPType = ProductTypes.Parts
        If bRuleMet Then
            ResultValue = "PARTS SLIDER"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(74374, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "PARTS SLIDER")
        End If

        oRule.SetMainProperties(79784, 0, 985, 0, 0, 0)
        ' This check comes after both "PARTS SLIDER" rules, so a liquidation unit ends as "SLIDER
        ' LIQUIDATION" even when it is a Parts product.
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_LiquidationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_LiquidationAnswer, RuleSections.Questions, "Unit Type", "Liquidation")) = "Yes"
        If bRuleMet Then
            ResultValue = "SLIDER LIQUIDATION"
            rc = ResultValue
            AddHistoryLogEntryStandardValueRule(79784, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "SLIDER LIQUIDATION")
        End If

        ' The returned rc replaces the caller's value. If nothing matched, the caller gets back
        ' exactly what it passed in.
        Return rc
    End Function


#End Region


#End Region

End Class
