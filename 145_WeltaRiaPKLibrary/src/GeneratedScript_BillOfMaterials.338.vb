' Computes bill-of-materials instruction values for three window cases (639, 633 and 840). Each
' case entry method binds a new BOMRule to the window, its parent wrapping and its grille, and
' builds a per-case WindowInfo object and a BOMLookupRoutineAttributes. It then runs its rules in
' a fixed order; each matching rule replaces the running result and writes a history entry, so the
' last matching rule decides the returned value. Series-specific rules sit in the _R functions,
' which take the running value and return either that value unchanged or a replacement. Rules that
' read answers first call SetMainProperties, because one BOMRule instance is shared by all rules
' in a case.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case Statements"
#Region "Generated Case Statements"
#Region "Window"

#Region "Case 639 : Sliding Window BOM Logic"

    ''' <summary>
    ''' Evaluates the sliding-window colour instruction by running ten rule blocks in order over one
    ''' running result. Base colour codes come first, then series and row-specific overrides, then
    ''' paint colours. Paint rules are last, so a painted sliding window returns a paint lookup
    ''' value even when a base colour rule matched earlier.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case639(ByVal SourceWindow As AWindow, _
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' This stays empty when no rule matches, for example when sPType does not contain
        ' "Sliding" and the series and assembly checks all fail.
        Dim sReturnValue As String = String.Empty
        ' Window Declarations
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing

        ' Dynamic Declarations
        Dim oRule As BOMRule
        Dim sVal As String
        Dim sVal1 As String

        ' Properties added to oPP for BOM Scripting
        oWrapping = oSourceWindow.ParentWrapping
        oGrille = oSourceWindow.Grilleapp

        ' The same rule object is passed to every CSRuleVariableValue call and every secondary
        ' function, so whatever rule identity was set last is the one in effect.
        oRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrille

        ' Temp Variable Declarations
        sVal1 = String.Empty
        sVal = ""

        Dim bOK As Boolean

        ' Instruction Declarations
        Dim oWNAIV639 As WindowInfo_WNAIV639 = New WindowInfo_WNAIV639(oSourceWindow)
        ' oPP carries the window and assembly to the display-name and custom-condition helpers,
        ' and it is passed on to the secondary functions.
        Dim oPP As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "Generated Instruction Code"

        ' Series 1 and 18 are excluded here because R66851 and R66853 handle them further down.
        ' The IsNullOrEmpty test runs before IndexOf, so a Nothing sPType short-circuits to False
        ' instead of throwing. The "Sliding" match ignores case.
        bOK = oWNAIV639.iSeriesID <> 1 AndAlso _
              oWNAIV639.iSeriesID <> 18 AndAlso _
              Not String.IsNullOrEmpty(oWNAIV639.sPType) AndAlso _
              (oWNAIV639.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If bOK Then

            ' Takes the displayed answer text for the Base Color question as the result and logs
            ' it under rule 53197 together with the question arguments.
            sVal1 = GetWindowQuestionCurrentAnswerDisplayName(oPP, "Base Color", "Base Color")
            sReturnValue = sVal1
            AddHistoryLogEntryVirtualFunctionRule( _
                53197, _
                sReturnValue, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Get Question Current Answer Display Name (Window)", _
                New String() {"Base Color", "Base Color"})

        End If
        ' Main Property
        oRule.SetMainProperties(68727, 0, 639, 0, 0, 0)
        ' The same sliding and series gate is evaluated again for each rule, so every rule block
        ' can be moved or removed without depending on the ones around it.
        bOK = oWNAIV639.iSeriesID <> 1 AndAlso _
              oWNAIV639.iSeriesID <> 18 AndAlso _
              Not String.IsNullOrEmpty(oWNAIV639.sPType) AndAlso _
              (oWNAIV639.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If bOK Then

            ' This is an exact string comparison against the answer text, so any change to the
            ' option's wording stops the match.
            bOK = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, oWNAIV639.QV2_BaseColor_BaseColorAnswer, RuleSections.Default, "Base Color", "Base Color")) = "White #141"
        End If
        If bOK Then

            ' This overwrites the display name set by rule 53197 with the fixed code for this
            ' colour. It is logged as a standard-value rule with the literal value as its
            ' argument.
            sVal1 = "W141"
            sReturnValue = sVal1
            AddHistoryLogEntryStandardValueRule(68727, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Default, NonCS_BillOfMaterials.BomHistoryTargets.AssignedValue, "W141")

        End If
        ' Main Property
        oRule.SetMainProperties(68728, 0, 639, 0, 0, 0)
        bOK = oWNAIV639.iSeriesID <> 1 AndAlso _
              oWNAIV639.iSeriesID <> 18 AndAlso _
              Not String.IsNullOrEmpty(oWNAIV639.sPType) AndAlso _
              (oWNAIV639.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If bOK Then

            ' Only one of "White #141" and "Cream White #137" can equal the answer, so at most one
            ' of rules 68727 and 68728 assigns a value.
            bOK = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, oWNAIV639.QV2_BaseColor_BaseColorAnswer, RuleSections.Default, "Base Color", "Base Color")) = "Cream White #137"
        End If
        If bOK Then

            sVal1 = "W137"
            sReturnValue = sVal1
            AddHistoryLogEntryStandardValueRule(68728, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Default, NonCS_BillOfMaterials.BomHistoryTargets.AssignedValue, "W137")

        End If
        ' Main Property
        bOK = oWNAIV639.iSeriesID = 19 OrElse oWNAIV639.iSeriesID = 24
        ' Series 19 and 24 get an aluminium colour lookup through R68735. Its return value
        ' replaces the running result even when the lookup gives nothing.
        If bOK Then

            sReturnValue = GetWindowInstructionValue_Case639_R68735(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV639, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case639_R68735
        If oWNAIV639.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            ' The custom condition is evaluated at most once per WindowInfo instance, and the
            ' CFNotSet flag is cleared afterwards. Later reads within this call reuse the cached
            ' Boolean.
            oWNAIV639.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oPP))
            oWNAIV639.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' A window qualifies for the exterior-row rule either through the custom condition or
        ' through one of five listed assembly IDs. The IDs are checked only when the condition
        ' returns False.
        bOK = oWNAIV639.CF_DoesAssemblyNameContainExteriorRow OrElse _
              AssemblyID = 196 OrElse _
              AssemblyID = 195 OrElse _
              AssemblyID = 197 OrElse _
              AssemblyID = 193 OrElse _
              AssemblyID = 194
        If bOK Then

            ' R66851 returns sReturnValue unchanged unless the series is 1 or 18, so for other
            ' series this call leaves the result as it was.
            sReturnValue = GetWindowInstructionValue_Case639_R66851(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV639, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case639_R66851
        If oWNAIV639.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            ' This uses the same once-only caching pattern as the exterior-row condition, with its
            ' own flag on oWNAIV639.
            oWNAIV639.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oPP))
            oWNAIV639.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        bOK = oWNAIV639.CF_DoesAssemblyNameContainInteriorRow
        If bOK Then

            ' The interior-row rule runs after the exterior one, so when both row conditions are
            ' true the interior value wins.
            sReturnValue = GetWindowInstructionValue_Case639_R66853(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV639, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case639_R66853
        ' Main Property
        oRule.SetMainProperties(53201, 0, 639, 0, 0, 0)
        ' Paint rule 53201 has no series gate, unlike the base colour rules. It applies to every
        ' sliding window whose Paint answer selects exterior painting.
        bOK = Not String.IsNullOrEmpty(oWNAIV639.sPType) AndAlso _
              (oWNAIV639.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If bOK Then

            bOK = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWNAIV639.QV6_ColorFinish_PaintAnswer, RuleSections.Default, "Color / Finish", "Paint")) = "Exterior"
        End If
        ' This is a second chance for the same rule: when the first answer check fails, the rule
        ' is retried against the "different colours" answer. The two answers together form an OR.
        If Not bOK Then

            bOK = Not String.IsNullOrEmpty(oWNAIV639.sPType) AndAlso _
                  (oWNAIV639.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            If bOK Then

                bOK = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWNAIV639.QV6_ColorFinish_PaintAnswer, RuleSections.Default, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
            End If
        End If
        If bOK Then

            ' SetLookupProperties must be called before the lookup so that the rule records which
            ' table and description are in use. Its second argument, 166, is the same table key
            ' passed to LookupAttribute.
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            ' The Primary section marks this answer as the lookup input. The answer checks above
            ' use the Default section.
            sVal = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, oWNAIV639.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.Primary, "Color / Finish", "Exterior Color"))
            ' Maps the selected exterior colour answer to its table 166 attribute, and that
            ' becomes the result.
            sVal1 = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "166")
            sReturnValue = sVal1
            AddHistoryLogEntryLookupTableRule( _
                53201, _
                sReturnValue, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Paint Exterior Color")

        End If
        ' Main Property
        oRule.SetMainProperties(53203, 0, 639, 0, 0, 0)
        bOK = Not String.IsNullOrEmpty(oWNAIV639.sPType) AndAlso _
              (oWNAIV639.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If bOK Then

            ' Only the "Exterior and Interior Same" answer reaches this rule. It excludes rule
            ' 53201, so at most one paint rule assigns a value.
            bOK = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWNAIV639.QV6_ColorFinish_PaintAnswer, RuleSections.Default, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        End If
        If bOK Then

            oRule.SetLookupProperties(68, 88, "Paint Color")
            sVal = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, oWNAIV639.QV8_ColorFinish_PaintColorAnswer, RuleSections.Primary, "Color / Finish", "Paint Color"))
            ' Table 88 is used here; it matches the second argument of the SetLookupProperties
            ' call just above.
            sVal1 = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "88")
            sReturnValue = sVal1
            AddHistoryLogEntryLookupTableRule( _
                53203, _
                sReturnValue, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Paint Color")

        End If
#End Region

        ' Returns whatever the last matching rule assigned, or the empty string when none matched.
        Return sReturnValue
    End Function
#End Region

#End Region
#End Region
#Region "Secondary Case Rule Functions"
#Region "Window"
#Region "Case 639 : Sliding Window BOM Logic"

    ''' <summary>
    ''' Looks up the exterior aluminium base colour answer in table 503 under rule 68734. The caller
    ''' runs this only for series 19 and 24.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case639_R68735(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV639, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        sVal1 = ""
        Dim bOK As Boolean

        ' Main Property
        oRule.SetMainProperties(68734, 0, 639, 0, 0, 0)
        ' The caller has already applied the series gate, so this rule always fires once the
        ' function is reached.
        bOK = True

        If bOK Then

            oRule.SetLookupProperties(415, 503, "Slider Bellevue Prestige Aluminium Colors")
            sVal1 = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Primary, "Base Color", "Exterior Aluminum Base Color"))
            ' The lookup result goes into rc. Because rc is passed ByVal, only the return value
            ' carries the result back to the caller.
            sReturnValue = DataAccess.LookupAttribute(sVal1, String.Empty, String.Empty, "503")
            rc = sReturnValue
            AddHistoryLogEntryLookupTableRule( _
                68734, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Slider Bellevue Prestige Aluminium Colors")

        End If


        ' The incoming rc value is always discarded here, because the single rule always assigns
        ' rc.
        Return rc
    End Function
    ''' <summary>
    ''' Sets the exterior aluminium colour for series 1 and 18 on rows chosen by the exterior-row
    ''' check. For any other series, the incoming value rc is returned untouched.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case639_R66851(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV639, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        Dim bOK As Boolean

        ' Main Property
        oRule.SetMainProperties(66726, 0, 639, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (series 1 and the answer is not
        ' "White #137 (Cream)") or series 18. Example: series 18 always takes the display name,
        ' whatever its answer.
        bOK = winProps.iSeriesID = 1 AndAlso _
              (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Default, "Base Color", "Exterior Aluminum Base Color")) <> "White #137 (Cream)") OrElse _
              winProps.iSeriesID = 18
        If bOK Then

            ' The question's displayed answer text becomes the value, and it is logged with the
            ' question arguments under rule 66726.
            sVal1 = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Exterior Aluminum Base Color")
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryVirtualFunctionRule( _
                66726, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Get Question Current Answer Display Name (Window)", _
                New String() {"Base Color", "Exterior Aluminum Base Color"})

        End If
        ' Main Property
        oRule.SetMainProperties(72649, 0, 639, 0, 0, 0)
        ' This is the series 1 complement of the rule above. With the cream answer, the fixed code
        ' "W137" is used instead of the display name.
        bOK = winProps.iSeriesID = 1 AndAlso _
              (CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Default, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)")
        If bOK Then

            sVal1 = "W137"
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(72649, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Default, NonCS_BillOfMaterials.BomHistoryTargets.AssignedValue, "W137")

        End If


        Return rc
    End Function
    ''' <summary>
    ''' Mirrors R66851 for the interior aluminium base colour. Series 1 with "White #141" becomes
    ''' "W141", other series 1 answers and all series 18 answers take the display name, and any
    ''' other series passes rc through.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case639_R66853(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV639, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        Dim bOK As Boolean

        ' Main Property
        oRule.SetMainProperties(66852, 0, 639, 0, 0, 0)
        ' The precedence is the same as in R66851: (series 1 and not "White #141") or series 18.
        bOK = winProps.iSeriesID = 1 AndAlso _
              (CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV4_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Default, "Base Color", "Interior Aluminum Base Color")) <> "White #141") OrElse _
              winProps.iSeriesID = 18
        If bOK Then

            sVal1 = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Interior Aluminum Base Color")
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryVirtualFunctionRule( _
                66852, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Get Question Current Answer Display Name (Window)", _
                New String() {"Base Color", "Interior Aluminum Base Color"})

        End If
        ' Main Property
        oRule.SetMainProperties(72650, 0, 639, 0, 0, 0)
        ' For series 1, exactly one of this rule and the one above matches, so the result always
        ' changes for that series.
        bOK = winProps.iSeriesID = 1 AndAlso _
              (CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV4_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Default, "Base Color", "Interior Aluminum Base Color")) = "White #141")
        If bOK Then

            sVal1 = "W141"
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryStandardValueRule(72650, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Default, NonCS_BillOfMaterials.BomHistoryTargets.AssignedValue, "W141")

        End If


        Return rc
    End Function
#End Region

#Region "Case 633 : Sliding BOM Logic"

    ''' <summary>
    ''' Computes a frame-height-based dimension for sliding windows. It starts from a general
    ''' reduction, replaces it with a series-specific height calculation, and then subtracts 0.3125
    ''' when the sill rule applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case633(ByVal SourceWindow As AWindow, _
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sReturnValue As String = String.Empty
        ' Window Declarations
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing

        ' Dynamic Declarations
        Dim oRule As BOMRule
        Dim sVal1 As String

        ' Properties added to oPP for BOM Scripting
        oWrapping = oSourceWindow.ParentWrapping
        oGrille = oSourceWindow.Grilleapp

        oRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrille

        ' Temp Variable Declarations
        sVal1 = String.Empty
        ' These hold the numeric forms of the running result and of the subtrahend for the sill
        ' calculation at the end.
        Dim fValue As Single = 0.0!
        Dim fValueT As Single = 0.0!

        Dim bOK As Boolean

        ' Instruction Declarations
        Dim oWNAIV633 As WindowInfo_WNAIV633 = New WindowInfo_WNAIV633(oSourceWindow)
        Dim oPP As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "Generated Instruction Code"

        ' The base rule has no condition. Every window starts with the Frame Height result of
        ' DecreaseWindowDimensionValue with argument "4", and the series rules below may replace
        ' it.
        bOK = True
        If bOK Then

            sVal1 = DecreaseWindowDimensionValue(oPP, "Frame Height", "4")
            sReturnValue = sVal1
            AddHistoryLogEntryVirtualFunctionRule( _
                53148, _
                sReturnValue, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Decrease Dimension Value (Window)", _
                New String() {"Frame Height", "4"})

        End If
        ' Main Property
        bOK = oWNAIV633.iSeriesID = 5 OrElse _
              oWNAIV633.iSeriesID = 4 OrElse _
              oWNAIV633.iSeriesID = 21 OrElse _
              oWNAIV633.iSeriesID = 22
        ' The four series groups do not overlap (5/4/21/22, 2/19/6/24/23, 1 and 18), so at most
        ' one secondary function replaces the base value. Series outside all groups keep the base
        ' value.
        If bOK Then

            sReturnValue = GetWindowInstructionValue_Case633_R66907(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV633, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case633_R66907
        bOK = oWNAIV633.iSeriesID = 2 OrElse _
              oWNAIV633.iSeriesID = 19 OrElse _
              oWNAIV633.iSeriesID = 6 OrElse _
              oWNAIV633.iSeriesID = 24 OrElse _
              oWNAIV633.iSeriesID = 23
        If bOK Then

            ' Series in this group use a reduction of 3.90625 through R68766 instead of 4.
            sReturnValue = GetWindowInstructionValue_Case633_R68766(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV633, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case633_R68766
        bOK = oWNAIV633.iSeriesID = 1
        If bOK Then

            ' Series 1 uses a reduction of 5.9375 through R66772.
            sReturnValue = GetWindowInstructionValue_Case633_R66772(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV633, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case633_R66772
        bOK = oWNAIV633.iSeriesID = 18
        If bOK Then

            ' Series 18 uses a reduction of 4.8125 through R68261.
            sReturnValue = GetWindowInstructionValue_Case633_R68261(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV633, oPP)
        End If
        ' Secondary Rule GetWindowInstructionValue_Case633_R68261
        oRule.SetMainProperties(82805, 0, 633, 0, 0, 0)
        ' The sill rule matches "All PVC Sill" for any series, but "Aluminum Sill" only for series
        ' 21 to 24. For example, series 5 with an aluminium sill skips the subtraction.
        bOK = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, oWNAIV633.QV2_Frame_SillTypeAnswer, RuleSections.Default, "Frame", "Sill Type")) = "All PVC Sill" OrElse _
              (oWNAIV633.iSeriesID = 21 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, oWNAIV633.QV2_Frame_SillTypeAnswer, RuleSections.Default, "Frame", "Sill Type")) = "Aluminum Sill")) OrElse _
              (oWNAIV633.iSeriesID = 22 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, oWNAIV633.QV2_Frame_SillTypeAnswer, RuleSections.Default, "Frame", "Sill Type")) = "Aluminum Sill")) OrElse _
              (oWNAIV633.iSeriesID = 23 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, oWNAIV633.QV2_Frame_SillTypeAnswer, RuleSections.Default, "Frame", "Sill Type")) = "Aluminum Sill")) OrElse _
              (oWNAIV633.iSeriesID = 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, oWNAIV633.QV2_Frame_SillTypeAnswer, RuleSections.Default, "Frame", "Sill Type")) = "Aluminum Sill"))
        If bOK Then

            ' This subtracts a fixed 0.3125 from the current result. Example: a current value of
            ' "56.09375" becomes 56.09375 - 0.3125 = 55.78125, which is then converted back with
            ' SingleToString.
            sVal1 = "0.3125"
            If FormatAsSingle(sReturnValue, fValue) Then
                If FormatAsSingle(sVal1, fValueT) Then
                    fValue -= fValueT
                    sReturnValue = SingleToString(fValue)
                Else
                    ' When the subtrahend cannot be read as a number, the literal replaces the
                    ' result instead of being subtracted.
                    sReturnValue = sVal1
                End If
            ElseIf sReturnValue.Length = 0 Then
                ' A non-numeric empty value becomes a formatted error naming rule 82805. A
                ' non-numeric value that is not empty is left as it is but still logged.
                sReturnValue = String.Format(m_sError, "82805", "subtract from")
            End If
            ' The history entry is logged with the Calculate action, whichever branch above was
            ' taken.
            AddHistoryLogEntryStandardValueRule(82805, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Calculate, NonCS_BillOfMaterials.BomHistoryTargets.AssignedValue, "0.3125")

        End If
#End Region

        ' Returns the height after any sill adjustment, or the base or series value when the sill
        ' rule did not match.
        Return sReturnValue
    End Function
#End Region

#End Region
#End Region
#End Region

#Region "Sliding"
#Region "Secondary Case Rule Functions"
#Region "Case 633 : Sliding BOM Logic"

    ''' <summary>
    ''' Builds the series 5/4/21/22 value in two logged steps. Rule 66906 takes the raw Frame
    ''' Height, then rule 66908 subtracts 3.90625 from it. Example: a height of 60 gives 56.09375.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case633_R66907(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV633, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        Dim fValue As Single
        Dim fValueT As Single
        Dim bOK As Boolean

        ' Main Property
        bOK = True

        If bOK Then

            ' The raw dimension is logged under rule 66906 before the subtraction, so the history
            ' shows both the input and the result.
            sVal1 = GetWindowDimensionValue(oAttributes, "Frame Height")
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryVirtualFunctionRule( _
                66906, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Get Dimension Value (Window)", _
                New String() {"Frame Height"})
            sVal1 = "3.90625"
            ' This has the same parse-and-subtract pattern as the sill rule in Case 633, applied
            ' to the height just read instead of the caller's value.
            If FormatAsSingle(rc, fValue) Then
                If FormatAsSingle(sVal1, fValueT) Then
                    fValue -= fValueT
                    rc = SingleToString(fValue)
                Else
                    rc = sVal1

                End If
            ElseIf rc.Length = 0 Then
                ' An empty dimension produces the error text for rule 66908. A non-numeric value
                ' that is not empty passes through unchanged.
                rc = String.Format(m_sError, "66908", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(66908, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Calculate, NonCS_BillOfMaterials.BomHistoryTargets.AssignedValue, "3.90625")

        End If


        Return rc
    End Function
    ''' <summary>
    ''' For the series 2/19/6/24/23 group, replaces the value with the Frame Height result of
    ''' DecreaseWindowDimensionValue with argument "3.90625". Unlike R66907, it makes a single
    ''' helper call and writes a single history entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case633_R68766(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV633, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        Dim bOK As Boolean

        ' Main Property
        bOK = True

        If bOK Then

            sVal1 = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "3.90625")
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryVirtualFunctionRule( _
                68765, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Decrease Dimension Value (Window)", _
                New String() {"Frame Height", "3.90625"})

        End If


        Return rc
    End Function
    ''' <summary>
    ''' For series 1, replaces the value with the Frame Height result of
    ''' DecreaseWindowDimensionValue with argument "5.9375". The incoming rc is always overwritten.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case633_R66772(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV633, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        Dim bOK As Boolean

        ' Main Property
        bOK = True

        If bOK Then

            sVal1 = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "5.9375")
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryVirtualFunctionRule( _
                66771, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Decrease Dimension Value (Window)", _
                New String() {"Frame Height", "5.9375"})

        End If


        Return rc
    End Function
    ''' <summary>
    ''' For series 18, replaces the value with the Frame Height result of
    ''' DecreaseWindowDimensionValue with argument "4.8125", logged under rule 68260.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case633_R68261(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV633, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Declare Function Variables
        Dim sReturnValue As String

        ' Declare Return Variable
        sReturnValue = String.Empty

        ' Declare Dynamic Variables
        Dim sVal1 As String
        Dim bOK As Boolean

        ' Main Property
        bOK = True

        If bOK Then

            sVal1 = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "4.8125")
            sReturnValue = sVal1
            rc = sReturnValue
            AddHistoryLogEntryVirtualFunctionRule( _
                68260, _
                rc, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "Decrease Dimension Value (Window)", _
                New String() {"Frame Height", "4.8125"})

        End If


        Return rc
    End Function
#End Region

#End Region
#End Region

#Region "Window"
#Region "Case 840 : MoveH, Comp in Group + Slider Call - Missing in BCO"

    ''' <summary>
    ''' Returns the slider call height code from the custom function SliderGetCallHeightCode. The
    ''' instruction has no conditions, so every window gets that function's output.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case840(ByVal SourceWindow As AWindow, _
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sReturnValue As String = String.Empty
        ' Window Declarations
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing

        ' Dynamic Declarations
        Dim oRule As BOMRule

        ' Properties added to oPP for BOM Scripting
        oWrapping = oSourceWindow.ParentWrapping
        oGrille = oSourceWindow.Grilleapp

        oRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrille

        ' Temp Variable Declarations
        Dim sValueTR As String = String.Empty

        ' Instruction Declarations
        Dim oPP As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bOK As Boolean

#Region "Generated Instruction Code"

        bOK = True
        If bOK Then

            ' The custom function receives oPP, so it sees the window and the assembly. Its string
            ' result is used as-is, without any further formatting.
            sValueTR = CustomBOMValue("SliderGetCallHeightCode", New CustomBOMValueParam(oPP))
            sReturnValue = sValueTR
            AddHistoryLogEntryCustomFunctionRule( _
                69703, _
                sReturnValue, _
                AssemblyID, InstructionID, _
                -1, -1, _
                BomHistoryActions.Default, _
                BomHistoryTargets.AssignedValue, _
                "SliderGetCallHeightCode")

        End If
#End Region

        ' Returns the custom function's result unchanged, after it has been logged under rule
        ' 69703.
        Return sReturnValue
    End Function
#End Region
#End Region
End Class
