' Works out one window instruction value as a string by running an ordered chain of rules against
' the window's product type, series, dimensions and question answers. Each rule that fires sets rc
' and records a history entry, so the last rule to fire decides the result; if none fires, the
' incoming rc is returned unchanged. Some rules are handed to helper methods, which receive the
' current rc and return it, possibly changed. The methods read and fill the same winProps, where
' each custom condition is evaluated once and then cached behind its CFNotSet flag.
' oRule.SetMainProperties is called between rules, with the id that the next rule logs or that its
' helper's name carries.
Imports ZALDETIA.Components.Reporting
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataAccessLayer
Imports ZALDETIA.Interfaces
Imports ZALDETIA.Interfaces.Framing
Imports ZALDETIA.Interfaces.Location
Imports ZALDETIA.Interfaces.Product
Imports ZALDETIA.Interfaces.Relationship
Imports ZALDETIA.Interfaces.Room
Imports ZALDETIA.Interfaces.Security
Imports ZALDETIA.Components.Reporting.ReportsConfiguration
Imports System.Web
Imports ZALDETIA.Components.Reporting.ReportDataSources
Imports ZALDETIA.Interfaces.Cache
Imports ZALDETIA.Interfaces.Estimating
Imports ZALDETIA.Interfaces.Codelist
Imports ZALDETIA.Interfaces.Framing.Advanced
Imports ZALDETIA.Interfaces.Project
Imports ZALDETIA.Interfaces.Drawing
Imports System.Math
Imports ZALDETIA.Interfaces.System_DB


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Evaluates the rules in a fixed order and returns the last value set. rc is passed ByVal, so
    ''' assignments here change only the local copy that is returned at the end. Reordering the
    ''' blocks changes which value wins, because the closing "Triple - Sealed Unit" check overwrites
    ''' anything set earlier.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R70263(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean

        ' First rule: a ptWNAIV unit matches only when IsCallWidth8 is false, and every other base
        ' product type matches through the fallback below. For example, a ptWNAIV unit whose
        ' IsCallWidth8 condition is true leaves bCondition false and keeps rc as passed in.
        bCondition = winProps.IBasePType = ProductTypes.ptWNAIV
        If bCondition Then
            ' CustomCondition is called only the first time the flag is needed. Once the result is
            ' stored, the CFNotSet flag is cleared, so later reads of CF_IsCallWidth8 reuse it,
            ' including the one in the next rule.
            If winProps.CFNotSet_IsCallWidth8 Then
                winProps.CF_IsCallWidth8 = CustomCondition("IsCallWidth8", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsCallWidth8 = False
            End If
            bCondition = (False = winProps.CF_IsCallWidth8)
        End If
        ' Reached for non-ptWNAIV units and for ptWNAIV units whose IsCallWidth8 was true; for the
        ' latter this test is false, so the rule does not fire.
        If Not bCondition Then
            bCondition = winProps.IBasePType <> ProductTypes.ptWNAIV
        End If

        If bCondition Then
            sValue = "3"
            rc = sValue
            ' The entry records the rule id, the new value and the assembly and instruction being
            ' evaluated, with both -1 arguments passed the same way as every other entry in this
            ' file.
            Me.AddHistoryLogEntryStandardValueRule(67389, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.othCheckSetValue, BomHistoryTargets.InstructionValue, "3")
        End If
        ' Prepares oRule for the rule whose history entry below logs the same id, so that rule's
        ' CSRuleVariableValue calls happen after this setup.
        oRule.SetMainProperties(90482, 0, 774, 0, 0, 0)

        ' The second rule is an OR chain built from fallbacks: each later test runs only while
        ' bCondition is still false, so the first test that succeeds sets the value to "4". A
        ' ptWNAIV unit whose IsCallWidth8 was true in the first rule matches here immediately,
        ' reusing the cached flag without calling CustomCondition again.
        bCondition = winProps.IBasePType = ProductTypes.ptWNAIV
        If bCondition Then
            If winProps.CFNotSet_IsCallWidth8 Then
                winProps.CF_IsCallWidth8 = CustomCondition("IsCallWidth8", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsCallWidth8 = False
            End If
            bCondition = (True = winProps.CF_IsCallWidth8)
        End If
        If Not bCondition Then
            ' Width limit for ptWNAIV outside series 2, 19, 23 and 24. For example, series 5 with
            ' a frame width of 90 passes because 90 > 83.375, while a width of exactly 83.375 does
            ' not.
            bCondition = winProps.ISeriesID <> 19 AndAlso winProps.ISeriesID <> 24 AndAlso winProps.ISeriesID <> 2 AndAlso winProps.IBasePType = ProductTypes.ptWNAIV AndAlso Not (winProps.ISeriesID = 23) AndAlso winProps.DV1_FrameWidthValue > 83.375F
        End If
        If Not bCondition Then
            ' Same pattern for the ptWNAMULextended_Cal70_177 type, with a larger limit of 125.125
            ' and the same excluded series.
            bCondition = winProps.ISeriesID <> 2 AndAlso winProps.ISeriesID <> 23 AndAlso winProps.ISeriesID <> 19 AndAlso winProps.IBasePType = ProductTypes.ptWNAMULextended_Cal70_177 AndAlso Not (winProps.ISeriesID = 24) AndAlso winProps.DV1_FrameWidthValue > 125.125F
        End If
        If Not bCondition Then
            ' Series 18 ptWNAIV units that reach this point match only when the separate
            ' IsCallWidth82 custom condition is true.
            bCondition = winProps.IBasePType = ProductTypes.ptWNAIV AndAlso winProps.ISeriesID = 18
            If bCondition Then
                If winProps.CFNotSet_IsCallWidth82 Then
                    winProps.CF_IsCallWidth82 = CustomCondition("IsCallWidth82", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsCallWidth82 = False
                End If
                bCondition = (True = winProps.CF_IsCallWidth82)
            End If
        End If
        If Not bCondition Then
            ' A negative call width combined with a frame width of at least 85 matches. The next
            ' two tests apply the same idea to call height and to the extended multi type.
            bCondition = winProps.IBasePType = ProductTypes.ptWNAIV AndAlso winProps.DV2_CallWidthValue < 0 AndAlso winProps.DV1_FrameWidthValue >= 85
        End If
        If Not bCondition Then
            bCondition = winProps.IBasePType = ProductTypes.ptWNAIV AndAlso winProps.DV3_CallHeightValue < 0 AndAlso winProps.DV4_FrameHeightValue > 81.5F
        End If
        If Not bCondition Then
            bCondition = winProps.IBasePType = ProductTypes.ptWNAMULextended_Cal70_177 AndAlso winProps.DV2_CallWidthValue < 0 AndAlso winProps.DV1_FrameWidthValue >= 126.5F
        End If
        If Not bCondition Then
            bCondition = winProps.IBasePType = ProductTypes.ptWNAMULextended_Cal70_177
            If bCondition Then
                If winProps.CFNotSet_IsCallWidth12 Then
                    winProps.CF_IsCallWidth12 = CustomCondition("IsCallWidth12", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsCallWidth12 = False
                End If
                bCondition = (True = winProps.CF_IsCallWidth12)
            End If
        End If
        If Not bCondition Then
            ' From here the glazing method answer is compared as text. CSRuleVariableValue is
            ' called again for each comparison rather than once and reused.
            bCondition = winProps.ISeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior"
        End If
        If Not bCondition Then
            ' For this glazing method in series 18, the assembly must also pass the interior-row
            ' custom condition.
            bCondition = winProps.ISeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = (True = winProps.CF_DoesAssemblyNameContainInteriorRow)
            End If
        End If
        If Not bCondition Then
            ' These two tests apply to every series and product type, so any unit with an
            ' exterior-only or interior-only single glazing method gets "4".
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Single"
        End If
        If Not bCondition Then
            ' ptWNAMULTriple units with a negative call width need a frame width of at least 168.
            bCondition = winProps.IBasePType = ProductTypes.ptWNAMULTriple AndAlso winProps.DV2_CallWidthValue < 0 AndAlso winProps.DV1_FrameWidthValue >= 168
        End If
        If Not bCondition Then
            ' Series 1 repeats the glazing method tests used above for series 18, including the
            ' interior-row check on the thermo exterior, single interior method.
            bCondition = winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
        End If
        If Not bCondition Then
            bCondition = winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Single"
        End If
        If Not bCondition Then
            bCondition = winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior"
        End If
        If Not bCondition Then
            bCondition = winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = (True = winProps.CF_DoesAssemblyNameContainInteriorRow)
            End If
        End If

        If bCondition Then
            sValue = "4"
            rc = sValue
            Me.AddHistoryLogEntryStandardValueRule(90482, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.othCheckSetValue, BomHistoryTargets.InstructionValue, "4")
        End If
        ' The third rule sets no value itself; when it matches, it hands the current rc to the
        ' R90193 method, which may return it unchanged.
        oRule.SetMainProperties(90193, 0, 0, 0, 0, 0)

        ' Series 1 with the thermo exterior, single interior method needs positive call width and
        ' height plus the exterior-row condition. A call width or height of zero or below fails
        ' both this test and the thermo exterior and interior test that follows.
        bCondition = winProps.ISeriesID = 1 AndAlso winProps.DV2_CallWidthValue > 0 AndAlso winProps.DV3_CallHeightValue > 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = (True = winProps.CF_DoesAssemblyNameContainExteriorRow)
        End If
        If Not bCondition Then
            bCondition = winProps.ISeriesID = 1 AndAlso winProps.DV2_CallWidthValue > 0 AndAlso winProps.DV3_CallHeightValue > 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        End If
        If Not bCondition Then
            ' For exterior-only or interior-only thermo glazing, the matching exterior-row or
            ' interior-row condition is checked, using the same cached flags as the checks earlier
            ' in this method.
            bCondition = winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Thermo"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = (True = winProps.CF_DoesAssemblyNameContainExteriorRow)
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Thermo"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = (True = winProps.CF_DoesAssemblyNameContainInteriorRow)
            End If
        End If

        If bCondition Then
            rc = GetWindowInstructionValue_Case774_R90193(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(67406, 0, 0, 0, 0, 0)



        ' The fourth and fifth rules split on series: this one covers every series other than 1
        ' and 18, and the next covers only 1 and 18. So at most one of the two helper calls runs,
        ' and both require the internal-only additional options answer to be "Yes".
        If winProps.ISeriesID <> 1 AndAlso winProps.ISeriesID <> 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.enuMap, winProps.QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.Glass, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" Then
            rc = GetWindowInstructionValue_Case774_R67406(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(67409, 0, 0, 0, 0, 0)


        ' AndAlso binds tighter than OrElse, so this reads as (series 1 and "Yes") or (series 18
        ' and "Yes").
        If winProps.ISeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.enuMap, winProps.QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.Glass, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" OrElse winProps.ISeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.enuMap, winProps.QV10_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.Glass, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" Then
            rc = GetWindowInstructionValue_Case774_R67409(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The last rule is checked whatever happened above.
        oRule.SetMainProperties(67380, 0, 774, 0, 0, 0)

        ' A "Triple - Sealed Unit" glazing method forces "3", even when an earlier rule or helper
        ' produced "4" or a glass thickness value.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_GlazingMethodAnswer", RuleVariableTypes.enuMap, winProps.QV6_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
            sValue = "3"
            rc = sValue
            Me.AddHistoryLogEntryStandardValueRule(67380, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.othCheckSetValue, BomHistoryTargets.InstructionValue, "3")
        End If
        ' Returns the incoming rc when no rule changed it.
        Return rc
    End Function

    ''' <summary>
    ''' Returns "4" when the exterior or interior panel uses a glass type outside the five listed
    ''' values and that side's assembly name condition is true; otherwise returns rc untouched.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R90193(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim bCondition As Boolean
        oRule.SetMainProperties(90192, 0, 774, 0, 0, 0)

        ' Any exterior glass type other than the five listed values passes the first part, an
        ' empty answer included. For example, "Grey, Low-E/Argon" fails it, leaving only the
        ' interior side able to produce "4".
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) <> "Grey" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) <> "Bronze" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) <> "Grey, Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) <> "Bronze, Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) <> "V-Groove, Low-E/Argon"
        If bCondition Then
            ' CustomCondition runs here only if this flag has not already been filled in this
            ' winProps.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = (True = winProps.CF_DoesAssemblyNameContainExteriorRow)
        End If
        If Not bCondition Then
            ' The interior side is tested only when the exterior side did not match, and it pairs
            ' the interior glass type with the interior-row condition.
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) <> "Grey" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) <> "Bronze" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) <> "Grey, Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) <> "Bronze, Low-E/Argon" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) <> "V-Groove, Low-E/Argon"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = (True = winProps.CF_DoesAssemblyNameContainInteriorRow)
            End If
        End If

        If bCondition Then
            sValue = "4"
            rc = sValue
            Me.AddHistoryLogEntryStandardValueRule(90192, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.othCheckSetValue, BomHistoryTargets.InstructionValue, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Can set "4" from the glass type and then replace it with the current Glass Thickness
    ''' question value, so the thickness takes precedence when that question applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R67406(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(70731, 0, 774, 0, 0, 0)

        ' Each IndexOf is guarded by IsNullOrEmpty, so a missing answer skips the test instead of
        ' calling IndexOf on Nothing. The search ignores case: an answer such as "Bronze,
        ' Low-E/Argon" contains "Bronze" at index 0 and sets "4".
        If (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_GlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV11_Glass_GlassTypeAnswer, RuleSections.Glass, "Glass", "Glass Type"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_GlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV11_Glass_GlassTypeAnswer, RuleSections.Glass, "Glass", "Glass Type")).IndexOf("Grey", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_GlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV11_Glass_GlassTypeAnswer, RuleSections.Glass, "Glass", "Glass Type"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_GlassTypeAnswer", RuleVariableTypes.enuMap, winProps.QV11_Glass_GlassTypeAnswer, RuleSections.Glass, "Glass", "Glass Type")).IndexOf("Bronze", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            sValue = "4"
            rc = sValue
            Me.AddHistoryLogEntryStandardValueRule(70731, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.othCheckSetValue, BomHistoryTargets.InstructionValue, "4")
        End If

        ' Whether the Glass Thickness question applies is a custom condition whose name joins
        ' section and question with "|"; it is cached on winProps like the other conditions.
        If winProps.CFNotSet_isQuestVisibleGlassGlassThickness Then
            winProps.CF_isQuestVisibleGlassGlassThickness = CustomCondition("isQuestVisibleGlass|GlassThickness", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isQuestVisibleGlassGlassThickness = False
        End If

        ' When the question applies, its current float value replaces rc, including a "4" set just
        ' above, and is logged as a virtual function rule under its own id rather than 70731.
        If winProps.CF_isQuestVisibleGlassGlassThickness Then
            sValue = Me.GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Glass Thickness")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(67404, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.othCheckSetValue, BomHistoryTargets.InstructionValue _
            , "Get Question Float Value (Window)", "Glass", "Glass Thickness")

        End If
        ' Returns the thickness value, "4" or the incoming rc, in that order of precedence.
        Return rc
    End Function

End Class
