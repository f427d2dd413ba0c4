' Computes the text for three window bill-of-materials instructions, 252, 254 and 255, from a
' window, its parent wrapping and its grille app. Each method builds a BOMRule context and then
' runs its rules in a fixed order. Every rule whose condition holds either replaces or extends a
' running result string, and records that step through the matching AddHistoryLogEntry method.
' Because the rules run in sequence, the last matching Replace rule decides the result, and Append
' or Prepend rules build on whatever came before them. Instruction 255 hands its grille-count
' rules to two helpers, which take the running result and return the new one.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Instruction Implementation "

    ''' <summary>
    ''' Result is decided by the last matching rule in this order: a grille base color lookup (no
    ''' condition), "White" for a commodity door, two painted-color lookups, an interior paint color
    ''' lookup, a custom color function, and a single space for thermo glazing on an interior row.
    ''' Because the first rule has no condition, the lookup from table 139 is the fallback when no
    ''' later rule matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case252(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim gaProps As GrilleAppInfo_WNAIV252
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim rc As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' oRule carries the window, wrapping and grille app, and is passed to every
        ' CSRuleVariableValue call. Each SetMainProperties call below sets the rule identity that
        ' the following condition and result reads run under, so it must come before that rule's
        ' CSRuleVariableValue calls.
        oRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sLookupKey As String
        Dim sValue As String = String.Empty
        sLookupKey = ""
        gaProps = New GrilleAppInfo_WNAIV252(oGrilleApp)
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNAIV252(oWindow)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The condition is fixed to True, so rc always gets this lookup result first.
        oRule.SetMainProperties(47641, 0, 252, 0, 0, 0)
        bCondition = True
        If bCondition Then
            oRule.SetLookupProperties(118, 139, "Glass Grill Base Color")
            ' The grille color answer is used as the key into lookup table "139", and whatever
            ' LookupAttribute returns becomes the result.
            sLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_GrilleColorAnswer", RuleVariableTypes.Text, gaProps.QV1_ga_GrilleColorAnswer, RuleSections.Result, "", "Grille Color"))
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupKey, String.Empty, String.Empty, "139")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(47641, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Glass Grill Base Color")
        End If

        ' Replace overwrites any earlier value. For example, a commodity door turns the looked-up
        ' base color into "White", unless a later rule also matches.
        oRule.SetMainProperties(50494, 0, 252, 0, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_CommodityDoorAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_CommodityDoorAnswer, RuleSections.Condition, "Unit Type", "Commodity Door")) = "Commodity Door"
        If bCondition Then
            sValue = "White"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(50494, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "White")
        End If

        oRule.SetMainProperties(28032, 0, 252, 0, 0, 0)
        ' Conditions compare exact answer strings, so any difference in case or wording means the
        ' rule does not match.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) = "Painted Interior and Exterior"
        If bCondition Then
            ' The lookup key is the painted color answer, and the table is "355" instead of "139".
            oRule.SetLookupProperties(308, 355, "Paint Grills Both Sides")
            sLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.Text, gaProps.QV5_ga_PaintedColorAnswer, RuleSections.Result, "", "Painted Color"))
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupKey, String.Empty, String.Empty, "355")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(28032, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Grills Both Sides")
        End If

        ' This rule matches either "Painted Interior Side Only" or "Painted Interior and
        ' Exterior". With "Painted Interior and Exterior", both this rule and the previous one run
        ' the same table 355 lookup, and rc ends with that value.
        oRule.SetMainProperties(47639, 0, 252, 0, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) = "Painted Interior Side Only"
        ' The second comparison runs only when the first fails, which makes this an OR of the two
        ' configuration values.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) = "Painted Interior and Exterior"
        End If
        If bCondition Then
            oRule.SetLookupProperties(308, 355, "Paint Grills Both Sides")
            sLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.Text, gaProps.QV5_ga_PaintedColorAnswer, RuleSections.Result, "", "Painted Color"))
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupKey, String.Empty, String.Empty, "355")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(47639, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Grills Both Sides")
        End If

        oRule.SetMainProperties(79867, 0, 252, 0, 0, 0)
        ' AndAlso short-circuits, so the configuration answer is read only when the Paint Grilles
        ' answer is "Yes". This rule takes its key from the interior paint color answer and looks
        ' it up in table "357".
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV6_ga_PaintGrillesAnswer", RuleVariableTypes.Text, gaProps.QV6_ga_PaintGrillesAnswer, RuleSections.Condition, "", "Paint Grilles")) = "Yes" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) = "Painted Exterior And Interior Different Colors"
        If bCondition Then
            oRule.SetLookupProperties(310, 357, "Paint Grills Interior")
            sLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV7_ga_InteriorPaintColorAnswer", RuleVariableTypes.Text, gaProps.QV7_ga_InteriorPaintColorAnswer, RuleSections.Result, "", "Interior Paint Color"))
            sValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupKey, String.Empty, String.Empty, "357")
            rc = sValue
            AddHistoryLogEntryLookupTableRule(79867, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Grills Interior")
        End If

        ' Three alternative clauses are tried in turn, and the first true one stops the chain.
        ' Each requires the configuration to be something other than "Unanswered", "None" or
        ' "Painted Exterior Side Only", and the painted color to equal one of three specific
        ' values. For example, configuration "Painted Interior Side Only" with color "Color match"
        ' passes the first clause.
        oRule.SetMainProperties(50507, 0, 252, 0, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "Unanswered" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "None" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "Painted Exterior Side Only" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.Text, gaProps.QV5_ga_PaintedColorAnswer, RuleSections.Condition, "", "Painted Color")) = "Color match"
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "None" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "Unanswered" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "Painted Exterior Side Only" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.Text, gaProps.QV5_ga_PaintedColorAnswer, RuleSections.Condition, "", "Painted Color")) = "Reproduction of Color Match"
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "Unanswered" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "None" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Text, gaProps.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Condition, "", "Painted grill configuration")) <> "Painted Exterior Side Only" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.Text, gaProps.QV5_ga_PaintedColorAnswer, RuleSections.Condition, "", "Painted Color")) = "Other Gentek Color"
        End If
        If bCondition Then
            ' The value comes from the custom function registered as "GetGrillCustomColor", which
            ' receives the window and assembly attributes built at the start of the method.
            sValue = CustomBOMValue("GetGrillCustomColor", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(50507, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GetGrillCustomColor")
        End If

        oRule.SetMainProperties(74727, 0, 252, 0, 0, 0)
        ' Matches series 18, or series 1 in the fallback branch, when the glazing method is
        ' "Thermo Exterior & Interior" and the custom interior-row condition is also true.
        bCondition = winProps.iSeriesID = 18 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_GlazingMethodAnswer", RuleVariableTypes.Text, winProps.QV9_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        If bCondition Then
            ' The CFNotSet flag lazily caches the custom condition on winProps. Both branches
            ' share that cache, so within one call CustomCondition runs at most once, and winProps
            ' is created fresh on each call.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' Reached when the series-18 branch failed. If that failure was on the custom condition,
        ' this branch still fails, because the series cannot be both 18 and 1.
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 1 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_GlazingMethodAnswer", RuleVariableTypes.Text, winProps.QV9_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCondition Then
            ' A single space replaces the whole result. Since this rule is last, it wins whenever
            ' it matches.
            sValue = " "
            rc = sValue
            AddHistoryLogEntryStandardValueRule(74727, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, " ")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Starts from the window's grille pattern type, which is set without a condition. It then
    ''' overrides that value with a single space for thermo-glazed interior rows on series 18 or 1.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case254(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim rc As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNAIV254(oWindow)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bCondition = True
        If bCondition Then
            ' The virtual function result becomes the starting value. It is logged under rule 8469
            ' with an empty argument list.
            sValue = GetWindowGrillePatternType(oAttributes)
            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(8469, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Window Grille Pattern Type", New String() {})
        End If

        ' This is the same interior-row check as in instruction 252, and it uses the same lazy
        ' cache. The only difference is that the glazing method comes from this instruction's
        ' window info type.
        oRule.SetMainProperties(74723, 0, 254, 0, 0, 0)
        bCondition = winProps.iSeriesID = 18 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Text, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 1 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Text, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCondition Then
            sValue = " "
            rc = sValue
            AddHistoryLogEntryStandardValueRule(74723, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, " ")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The result depends on the window's iGPI value. Values 1, 5 and 2 each produce a grille count
    ''' through a helper or inline rules. Values 10 and 11 produce a spoke count text, and value 10
    ''' also appends the hub type. Any other value leaves rc empty unless the final blank-space rule
    ''' matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case255(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim rc As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNAIV255(oWindow)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The iGPI checks are separate Ifs, but only one can match because they test distinct
        ' values of the same field.
        bCondition = winProps.iGPI = 1
        If bCondition Then
            ' The helper receives rc and returns the new value. Its first step replaces rc, so the
            ' incoming text is discarded.
            rc = GetWindowInstructionValue_Case255_R85178(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        bCondition = winProps.iGPI = 5
        If bCondition Then
            ' Same as the iGPI 1 path, except the high count is reduced by one before the text is
            ' built.
            rc = GetWindowInstructionValue_Case255_R85175(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        bCondition = winProps.iGPI = 2
        If bCondition Then
            ' The helper for iGPI 2 is called here with the same arguments and the same return
            ' contract as the other helpers.
            rc = GetWindowInstructionValue_Case255_R85176(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The OR of iGPI 10 and 11 is written as a second check that runs only when the first
        ' fails.
        bCondition = winProps.iGPI = 10
        If Not bCondition Then
            bCondition = winProps.iGPI = 11
        End If
        If bCondition Then
            ' The spoke count is read as a float answer for the "Left Glass" question "Number of
            ' Spokes". It replaces rc, and then " Spokes w/ " is appended to it.
            sValue = GetGlassQuestionCurrentFloatValue(oAttributes, "Left Glass", "Number of Spokes")
            rc = sValue
            AddHistoryLogEntryVirtualFunctionRule(49119, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question Float Value (Glass)", New String() {"Left Glass", "Number of Spokes"})
            sValue = " Spokes w/ "
            rc &= sValue
            AddHistoryLogEntryStandardValueRule(49121, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, " Spokes w/ ")
        End If

        ' Only iGPI 10 appends the hub type. For example, a spoke value of "8" with hub type
        ' "Round" gives "8 Spokes w/ Round", while iGPI 11 stops at "8 Spokes w/ ".
        bCondition = winProps.iGPI = 10
        If bCondition Then
            sValue = GetGlassQuestionCurrentStringValue(oAttributes, "Left Glass", "Hub Type")
            rc &= sValue
            AddHistoryLogEntryVirtualFunctionRule(49122, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Glass)", New String() {"Left Glass", "Hub Type"})
        End If

        ' This is the interior-row blank-space rule again. As the last rule, it replaces any text
        ' built above whenever it matches.
        oRule.SetMainProperties(74724, 0, 255, 0, 0, 0)
        bCondition = winProps.iSeriesID = 18 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Text, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 1 _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Text, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Condition, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCondition Then
            sValue = " "
            rc = sValue
            AddHistoryLogEntryStandardValueRule(74724, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, " ")
        End If
        Return rc
    End Function

#End Region

#Region " Partial Methods "

    ''' <summary>
    ''' Builds "wide x high" by prepending pieces in reverse order. For example, a high value of "3"
    ''' and a wide value of "2" give "3", then " x 3", then "2 x 3".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case255_R85178(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV255, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean = True
        If bCondition Then
            sValue = CustomBOMValue("GetGrillNumberHighValue", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(48223, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GetGrillNumberHighValue")
            sValue = " x "
            ' Prepending means each new piece goes in front, so the steps must stay in this order
            ' to produce the wide value first.
            rc = sValue & rc
            AddHistoryLogEntryStandardValueRule(48220, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Value, " x ")
            sValue = CustomBOMValue("GetGrillNumberWideValue", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue & rc
            AddHistoryLogEntryCustomFunctionRule(47702, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GetGrillNumberWideValue")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds "wide x (high - 1)". For example, a high value of "4" and a wide value of "2" give
    ''' "4", then the number three rendered by SingleToString, then " x 3", then "2 x 3".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case255_R85175(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV255, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sngValue, sngOperand As Single
        Dim sValue As String = String.Empty
        ' Both Singles start at zero and are filled by FormatAsSingle only when parsing succeeds.
        sngValue = 0.0F
        sngOperand = 0.0F
        Dim bCondition As Boolean = True
        If bCondition Then
            sValue = CustomBOMValue("GetGrillNumberHighValue", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(85177, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GetGrillNumberHighValue")
            sValue = "1"
            ' The subtraction runs only when rc and the operand "1" both pass FormatAsSingle. If
            ' rc is empty, it becomes the m_sError template filled with rule "48224" and "subtract
            ' from". If rc is non-empty but does not parse, it is left unchanged.
            If FormatAsSingle(rc, sngValue) Then
                If FormatAsSingle(sValue, sngOperand) Then
                    sngValue -= sngOperand
                    rc = SingleToString(sngValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "48224", "subtract from")
            End If
            ' The history entry records a Subtract of "1" on every path, together with whatever rc
            ' ended up holding.
            AddHistoryLogEntryStandardValueRule(48224, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Value, "1")
            sValue = " x "
            ' The " x " separator and then the wide value are prepended to the adjusted count,
            ' following the same order as the iGPI 1 helper.
            rc = sValue & rc
            AddHistoryLogEntryStandardValueRule(85179, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Value, " x ")
            sValue = CustomBOMValue("GetGrillNumberWideValue", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            rc = sValue & rc
            AddHistoryLogEntryCustomFunctionRule(85180, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GetGrillNumberWideValue")
        End If
        Return rc
    End Function

#End Region

End Class
