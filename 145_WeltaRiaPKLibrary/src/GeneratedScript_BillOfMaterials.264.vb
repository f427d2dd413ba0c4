' Computes bill-of-materials instruction values for window assemblies as strings. Each function
' builds its result rc, in order, from custom conditions, question answers, lookup tables or
' another assembly's instruction value. Every step that changes rc writes a history entry with a
' rule id, the new rc and an action. The action is Add when the value replaced rc and
' HorizontalConcatenation when it was appended, so the log traces how the final string was
' reached. Custom condition results are cached on a per-window info object through paired
' CFNotSet_/CF_ fields: CustomCondition runs on first need and later reads use the stored flag.
' Because rc is carried through the steps in sequence, the order of the steps decides which value
' survives.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns rc after three stages: up to four replacing values from the A11I520 conditions, an
    ''' unconditional "w", then up to four appended values from the A11I521 conditions. rc is ByVal,
    ''' so only the return value carries the result back. Conditions are cached on winProps, so a
    ''' winProps reused across calls keeps results already computed. Example: with 520 Cfx true and
    ''' its Csa/Clt false, and 521 Clt true with its Cfx, Csa and Crt false, an input "Q" becomes
    ''' "FX", then "FXw", then "FXwHNG".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case532_R57511(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNAIV532, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strNewValue As String = String.Empty
        ' Evaluate-once pattern: CustomCondition runs only while the NotSet flag is still true.
        ' The flag is then cleared, so later reads use the cached CF value and the condition is
        ' never evaluated twice on this winProps.
        If winProps.CFNotSet_A11I520Crt Then
            winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Crt = False
        End If
        ' Cfx is fetched here only when Crt holds; when Crt is false it stays unset and the HNG
        ' test below short-circuits before reading it.
        If winProps.CF_A11I520Crt Then
            If winProps.CFNotSet_A11I520Cfx Then
                winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfx = False
            End If
        End If
        ' The 520 values replace rc rather than append. When several 520 rules match, the last one
        ' wins: Cfx true with Clt and Cac true ends as "STK", not "FX". HNG and FX never both
        ' apply, because HNG requires Cfx to be false.
        If winProps.CF_A11I520Crt AndAlso Not winProps.CF_A11I520Cfx Then
            strNewValue = "HNG"
            rc = strNewValue
            AddHistoryLogEntryStandardValueRule(65908, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "HNG")
        End If
        ' The nested fetch above skips Cfx when Crt is false. This guarantees Cfx is known before
        ' the FX rule reads it.
        If winProps.CFNotSet_A11I520Cfx Then
            winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfx = False
        End If
        If winProps.CF_A11I520Cfx Then
            strNewValue = "FX"
            rc = strNewValue
            AddHistoryLogEntryStandardValueRule(65910, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "FX")
        End If
        If winProps.CFNotSet_A11I520Csa Then
            winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csa = False
        End If
        ' Clt is fetched here only when Csa holds. The check before the STK rule fills it in
        ' otherwise, so Clt is always known before STK is decided.
        If winProps.CF_A11I520Csa AndAlso winProps.CFNotSet_A11I520Clt Then
            winProps.CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Clt = False
        End If
        If winProps.CF_A11I520Csa AndAlso winProps.CF_A11I520Clt Then
            strNewValue = "SA"
            rc = strNewValue
            AddHistoryLogEntryStandardValueRule(65911, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "SA")
        End If
        If winProps.CFNotSet_A11I520Clt Then
            winProps.CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Clt = False
        End If
        If winProps.CF_A11I520Clt AndAlso winProps.CFNotSet_A11I520Cac Then
            winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cac = False
        End If
        If winProps.CF_A11I520Clt AndAlso winProps.CF_A11I520Cac Then
            strNewValue = "STK"
            rc = strNewValue
            AddHistoryLogEntryStandardValueRule(65912, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "STK")
        End If
        '>>>( -1028, IF, INSTRUCTION VALUE, A11I653K553C = TRUE )
        '>>>( -1029, THEN, LOOKUP VALUE, w )
        '>>>( -1030, THEN, INSTRUCTION VALUE, A11I653K553LV = A11I653K553LV + LOOKUP VALUE  )
        If True Then
            strNewValue = "w"
            rc = rc & strNewValue
            AddHistoryLogEntryStandardValueRule(65913, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "w")
        End If
        ' The 521 group has the same shape as the 520 group, but the roles shift: HNG needs Clt,
        ' SA needs Crt, and STK needs Crt and Cac. All of its values are concatenated, so several
        ' can accumulate: Cfx, Csa, Crt and Cac all true give "...wFXSASTK".
        If winProps.CFNotSet_A11I521Clt Then
            winProps.CF_A11I521Clt = CustomCondition("A11I521Clt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Clt = False
        End If
        If winProps.CF_A11I521Clt Then
            If winProps.CFNotSet_A11I521Cfx Then
                winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfx = False
            End If
        End If
        If winProps.CF_A11I521Clt AndAlso Not winProps.CF_A11I521Cfx Then
            strNewValue = "HNG"
            rc = rc & strNewValue
            ' The log receives the whole rc after the append. The appended piece alone is passed
            ' as the last argument.
            AddHistoryLogEntryStandardValueRule(65914, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "HNG")
        End If
        If winProps.CFNotSet_A11I521Cfx Then
            winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cfx = False
        End If
        If winProps.CF_A11I521Cfx Then
            strNewValue = "FX"
            rc = rc & strNewValue
            AddHistoryLogEntryStandardValueRule(65916, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "FX")
        End If
        If winProps.CFNotSet_A11I521Csa Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = False
        End If
        If winProps.CF_A11I521Csa AndAlso winProps.CFNotSet_A11I521Crt Then
            winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Crt = False
        End If
        If winProps.CF_A11I521Csa AndAlso winProps.CF_A11I521Crt Then
            strNewValue = "SA"
            rc = rc & strNewValue
            AddHistoryLogEntryStandardValueRule(65917, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "SA")
        End If
        If winProps.CFNotSet_A11I521Crt Then
            winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Crt = False
        End If
        If winProps.CF_A11I521Crt AndAlso winProps.CFNotSet_A11I521Cac Then
            winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cac = False
        End If
        If winProps.CF_A11I521Crt AndAlso winProps.CF_A11I521Cac Then
            strNewValue = "STK"
            rc = rc & strNewValue
            AddHistoryLogEntryStandardValueRule(65918, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "STK")
        End If
        ' The result is the input rc (possibly replaced by a 520 value) followed by "w" and any
        ' 521 pieces.
        Return rc
    End Function

    ''' <summary>
    ''' Copies an astragal/mullion drill position from the "Frame Head" assembly. AssemblyID 29 or
    ''' 164 selects #1, 48 or 165 selects #2, and 49 or 166 selects #3. One id can match at most one
    ''' branch, so at most one lookup runs. Any other id returns String.Empty and writes no history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case675(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim Rule As NonCS_BillOfMaterials.BOMRule
        Dim Window As WeltaRia.AWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping
        Dim Grilleapp As WeltaRia.AGrilleApp
        Dim Attributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim rc As String = String.Empty
        ' SourceWindow must not be Nothing, because its ParentWrapping and GrilleApp are read
        ' directly below.
        Window = SourceWindow
        Wrapping = Nothing
        Grilleapp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.GrilleApp
        Rule = New NonCS_BillOfMaterials.BOMRule()
        Rule.Window = Window
        Rule.Wrapping = Wrapping
        Rule.GrilleApp = Grilleapp
        Dim strNewValue As String = String.Empty
        ' Attributes binds this window and assembly. GetOtherAssemblyInstructionValue receives it
        ' to locate the named assembly's instruction for the same window.
        Attributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If AssemblyID = 29 OrElse AssemblyID = 164 Then
            strNewValue = GetOtherAssemblyInstructionValue(Attributes, "Frame Head", "Astragal/Mullion Drill Position #1")
            rc = strNewValue
            ' The virtual-function log records the function name and both arguments alongside rc,
            ' so the history shows which assembly and instruction the value was copied from.
            AddHistoryLogEntryVirtualFunctionRule(57552, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Get Other Assembly Instruction Value", "Frame Head", "Astragal/Mullion Drill Position #1")
        End If

        If AssemblyID = 48 OrElse AssemblyID = 165 Then
            strNewValue = GetOtherAssemblyInstructionValue(Attributes, "Frame Head", "Astragal/Mullion Drill Position #2")
            rc = strNewValue
            AddHistoryLogEntryVirtualFunctionRule(57553, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Get Other Assembly Instruction Value", "Frame Head", "Astragal/Mullion Drill Position #2")
        End If

        If AssemblyID = 49 OrElse AssemblyID = 166 Then
            strNewValue = GetOtherAssemblyInstructionValue(Attributes, "Frame Head", "Astragal/Mullion Drill Position #3")
            rc = strNewValue
            AddHistoryLogEntryVirtualFunctionRule(57554, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Get Other Assembly Instruction Value", "Frame Head", "Astragal/Mullion Drill Position #3")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Same shape as the drill-position case, but the source is the "Unit" assembly's Post1Type,
    ''' Post2Type or Post3Type, chosen by the same AssemblyID pairs. An unmatched id returns
    ''' String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case674(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim Rule As NonCS_BillOfMaterials.BOMRule
        Dim Window As WeltaRia.AWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping
        Dim Grilleapp As WeltaRia.AGrilleApp
        Dim Attributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim rc As String = String.Empty
        Window = SourceWindow
        Wrapping = Nothing
        Grilleapp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.GrilleApp
        Rule = New NonCS_BillOfMaterials.BOMRule()
        Rule.Window = Window
        Rule.Wrapping = Wrapping
        Rule.GrilleApp = Grilleapp
        Dim strNewValue As String = String.Empty
        ' Attributes carries the window and AssemblyID into each cross-assembly lookup below.
        Attributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If AssemblyID = 29 OrElse AssemblyID = 164 Then
            strNewValue = GetOtherAssemblyInstructionValue(Attributes, "Unit", "Post1Type")
            rc = strNewValue
            AddHistoryLogEntryVirtualFunctionRule(57549, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Get Other Assembly Instruction Value", "Unit", "Post1Type")
        End If

        If AssemblyID = 48 OrElse AssemblyID = 165 Then
            strNewValue = GetOtherAssemblyInstructionValue(Attributes, "Unit", "Post2Type")
            rc = strNewValue
            AddHistoryLogEntryVirtualFunctionRule(57550, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Get Other Assembly Instruction Value", "Unit", "Post2Type")
        End If

        If AssemblyID = 49 OrElse AssemblyID = 166 Then
            strNewValue = GetOtherAssemblyInstructionValue(Attributes, "Unit", "Post3Type")
            rc = strNewValue
            AddHistoryLogEntryVirtualFunctionRule(57551, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Get Other Assembly Instruction Value", "Unit", "Post3Type")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Builds the post type code for this window in two parts. First comes a base value from one of
    ''' four lookup-table rules, which "BX" can override. Then exactly one of "-LT" or "-RT" is
    ''' appended.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case481(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim Rule As NonCS_BillOfMaterials.BOMRule
        Dim Window As WeltaRia.AWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping
        Dim Grilleapp As WeltaRia.AGrilleApp
        Dim Attributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim rc As String = String.Empty
        Window = SourceWindow
        Wrapping = Nothing
        Grilleapp = Nothing
        Wrapping = Window.ParentWrapping
        Grilleapp = Window.GrilleApp
        Rule = New NonCS_BillOfMaterials.BOMRule()
        Rule.Window = Window
        Rule.Wrapping = Wrapping
        Rule.GrilleApp = Grilleapp
        Dim strNewValue As String = String.Empty
        Dim strLookupValue As String = String.Empty
        Dim bEvaluate As Boolean = False
        ' wi is created anew on each call, so its question answers, iPConf and condition cache
        ' belong to this call only.
        Dim wi As New WindowInfo_WNAIV481(Window)
        Attributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Before each rule, its id (28378 here) and 481 are stamped onto Rule, and Rule is then
        ' passed with every variable read for that rule.
        Rule.SetMainProperties(28378, 0, 481, 0, 0, 0)
        ' The four lookup rules split on iPConf being zero or nonzero and on the swing answer
        ' being "Inswing" or "Outswing". For one answer value at most one rule matches. AndAlso
        ' means the swing answer is read only after the iPConf test passes.
        bEvaluate = wi.iPConf = 0 AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, wi.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing" 'A1 - No Condition
        If bEvaluate Then
            Rule.SetLookupProperties(271, 315, "Post 1 Type Standard")
            strNewValue = CSRuleVariableValue(Rule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionValue, wi.QV3_UnitType_OperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Operation / Venting"))
            ' The Operation / Venting answer is the key into lookup table 315. The result replaces
            ' rc even when the lookup returns an empty string.
            strLookupValue = DataAccess.LookupAttribute(strNewValue, String.Empty, String.Empty, "315")
            rc = strLookupValue
            AddHistoryLogEntryLookupTableRule(28378, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Post 1 Type Standard")
        End If
        Rule.SetMainProperties(42622, 0, 481, 0, 0, 0)
        bEvaluate = wi.iPConf <> 0 AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, wi.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing" 'A1 - Condition
        If bEvaluate Then
            ' The sidelite variant (nonzero iPConf) keys table 316 with the Configuration
            ' Operation / Venting answer instead.
            Rule.SetLookupProperties(272, 316, "Post 1 Type Sidelite")
            strNewValue = CSRuleVariableValue(Rule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionValue, wi.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Configuration Operation / Venting"))
            strLookupValue = DataAccess.LookupAttribute(strNewValue, String.Empty, String.Empty, "316")
            rc = strLookupValue
            AddHistoryLogEntryLookupTableRule(42622, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Post 1 Type Sidelite")
        End If
        Rule.SetMainProperties(57424, 0, 481, 0, 0, 0)
        bEvaluate = wi.iPConf = 0 AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, wi.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing" 'A1 - No Condition
        If bEvaluate Then
            ' The Outswing pair mirrors the Inswing pair: table 320 for standard units and table
            ' 319 for sidelites.
            Rule.SetLookupProperties(276, 320, "Post 2 Type Standard (end post)")
            strNewValue = CSRuleVariableValue(Rule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionValue, wi.QV3_UnitType_OperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Operation / Venting"))
            strLookupValue = DataAccess.LookupAttribute(strNewValue, String.Empty, String.Empty, "320")
            rc = strLookupValue
            AddHistoryLogEntryLookupTableRule(57424, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Post 2 Type Standard (end post)")
        End If
        Rule.SetMainProperties(57425, 0, 481, 0, 0, 0)
        bEvaluate = wi.iPConf <> 0 AndAlso CSRuleVariableValue(Rule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, wi.QV2_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing" 'A1 - Condition
        If bEvaluate Then
            Rule.SetLookupProperties(275, 319, "Post 2 Type Sidelite (end post)")
            strNewValue = CSRuleVariableValue(Rule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionValue, wi.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Configuration Operation / Venting"))
            strLookupValue = DataAccess.LookupAttribute(strNewValue, String.Empty, String.Empty, "319")
            rc = strLookupValue
            AddHistoryLogEntryLookupTableRule(57425, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "Post 2 Type Sidelite (end post)")
        End If
        Rule.SetMainProperties(66025, 0, 481, 0, 0, 0)
        ' Runs after all four lookups and assigns rather than appends. A "Double-Jamb Continuous"
        ' mulling method therefore discards any lookup result and leaves "BX" as the base.
        bEvaluate = CSRuleVariableValue(Rule, New RuleVariable("QV5_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionValue, wi.QV5_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous" AndAlso True 'A1 - No Condition
        If bEvaluate Then
            strNewValue = "BX"
            rc = strNewValue
            AddHistoryLogEntryStandardValueRule(66025, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Add, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "BX")
        End If
        ' The -LT test is a three-way OR built by fall-through: (C2 and Csa), else (Cf and C2),
        ' else (not C2). bEvaluate carries each partial result, and a later branch runs only if
        ' the earlier ones failed.
        If wi.CFNotSet_A11I517C2 Then
            wi.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(Attributes))
            wi.CFNotSet_A11I517C2 = False
        End If
        bEvaluate = wi.CF_A11I517C2
        If bEvaluate Then
            If wi.CFNotSet_A11I519Csa Then
                wi.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(Attributes))
                wi.CFNotSet_A11I519Csa = False
            End If
            bEvaluate = wi.CF_A11I519Csa
        End If
        If Not bEvaluate Then
            If wi.CFNotSet_A11I519Cf Then
                wi.CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomBOMValueConditionParam(Attributes))
                wi.CFNotSet_A11I519Cf = False
            End If
            bEvaluate = wi.CF_A11I519Cf
            If bEvaluate Then
                If wi.CFNotSet_A11I517C2 Then
                    wi.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(Attributes))
                    wi.CFNotSet_A11I517C2 = False
                End If
                bEvaluate = wi.CF_A11I517C2
            End If
        End If
        If Not bEvaluate Then
            If wi.CFNotSet_A11I517C2 Then
                wi.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(Attributes))
                wi.CFNotSet_A11I517C2 = False
            End If
            bEvaluate = Not wi.CF_A11I517C2
        End If
        ' Taken together, "-LT" is appended unless C2 is true while both Csa and Cf are false.
        If bEvaluate Then
            strNewValue = "-LT"
            rc += strNewValue
            AddHistoryLogEntryStandardValueRule(28713, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "-LT")
        End If
        ' The -RT test is an AND chain: not Cf, then C2, then not Csa, each step running only if
        ' the previous one held. It selects exactly the case the -LT test excludes, so every call
        ' appends exactly one of the two suffixes.
        If wi.CFNotSet_A11I519Cf Then
            wi.CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomBOMValueConditionParam(Attributes))
            wi.CFNotSet_A11I519Cf = False
        End If
        bEvaluate = Not wi.CF_A11I519Cf
        If bEvaluate Then
            If wi.CFNotSet_A11I517C2 Then
                wi.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(Attributes))
                wi.CFNotSet_A11I517C2 = False
            End If
            bEvaluate = wi.CF_A11I517C2
        End If
        If bEvaluate Then
            If wi.CFNotSet_A11I519Csa Then
                wi.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(Attributes))
                wi.CFNotSet_A11I519Csa = False
            End If
            bEvaluate = Not wi.CF_A11I519Csa
        End If
        ' Example: a table-315 result "P" with C2 true and Csa and Cf false gives "P-RT". Cf true
        ' instead gives "P-LT".
        If bEvaluate Then
            strNewValue = "-RT"
            rc += strNewValue
            AddHistoryLogEntryStandardValueRule(28855, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.HorizontalConcatenation, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.NormalInstructionValue, "-RT")
        End If
        ' When no base rule matched, rc is still empty here, so the result is just "-LT" or "-RT".
        Return rc
    End Function
End Class
