' Works out bill-of-materials instruction values for two window cases by evaluating a fixed
' sequence of rules against the window's properties and the user's rule answers. Case 546 runs
' four rules in order, and each rule that matches overwrites the result, so the last matching rule
' decides. Case 241 sends sliding and non-sliding base product types to separate sub-rule
' functions, which pass a running string along, either replacing it or appending to it. Custom
' conditions are cached on the window-properties object through paired CFNotSet/CF fields, so a
' named condition already computed in a call is reused rather than evaluated again. Every rule
' that takes effect also writes a history entry recording the rule number and the value it
' produced.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Auto Generated Solution"

    ''' <summary>
    ''' Evaluates four rules in sequence (55611, 57359, 55619, 55622) and returns the value set by
    ''' the last one that matched, or an empty string if none did. The first two rules are lookups
    ''' and apply only to assembly 11. The last two set "LEFT" or "RIGHT" and apply only to
    ''' assemblies 29, 48 and 49. As a result, an assembly 11 window can never end up with LEFT or
    ''' RIGHT.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case546(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sGetWindowRuleChoice As String = String.Empty
        Dim clsWN As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrillApp As WeltaRia.AGrilleApp = Nothing
        Wrapping = clsWN.ParentWrapping
        GrillApp = clsWN.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = clsWN
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrillApp
        Dim sCurrentValue As String = String.Empty
        Dim sInstructionValue As String = ""
        Dim mInstructionResult As Boolean
        '//Get the winproperties instance corresponding to this window type.
        Dim winProps As New WindowInfo_WNAIV546(clsWN)
        '//Create an Attributes instance for callback to the
        '//NonCS_BillOfMaterials class garbage collection
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The single oRule object is reused by every rule, so its main properties are reset to
        ' this rule's numbers before its condition and value are read. The same rule number is
        ' then passed to the history entry.
        oRule.SetMainProperties(55611, 11, 546)
        ' Rules 55611 and 57359 both need assembly 11 and are split on whether iPConf is zero or
        ' not. Rule 57359 can still match when iPConf is non-zero, through its mulling clause.
        mInstructionResult = ((AssemblyID = 11) AndAlso winProps.iPConf <> 0)
        If mInstructionResult Then
            oRule.SetLookupProperties(365, 423, "Screen PSE Sidelite")
            ' The "Configuration Operation / Venting" answer is the key for lookup table 423,
            ' which matches the second number given to SetLookupProperties. Whatever the lookup
            ' returns becomes the result.
            sInstructionValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Ignore, "Unit Type", "Configuration Operation / Venting"))
            sCurrentValue = DataAccess.LookupAttribute(sInstructionValue, String.Empty, String.Empty, "423")
            sGetWindowRuleChoice = sCurrentValue

            AddHistoryLogEntryLookupTableRule(55611, sGetWindowRuleChoice, AssemblyID, InstructionID, , , , , "Screen PSE Sidelite")
        End If
        oRule.SetMainProperties(57359, 11, 546)
        ' OrElse short-circuits, so the mulling answer is read only when the iPConf = 0 clause
        ' fails. Example: with assembly 11, iPConf 3 and mulling "Box to Box - Modular", rule
        ' 55611 sets a value, and then this rule overwrites it with the table 435 lookup.
        mInstructionResult = ((AssemblyID = 11) AndAlso winProps.iPConf = 0) OrElse ((AssemblyID = 11) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.UserInput, winProps.QV3_UnitType_MullingConstructionMethodAnswer, RuleSections.VisibleInDocument, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")
        If mInstructionResult Then
            oRule.SetLookupProperties(374, 435, "Screen PSE Standard")
            sInstructionValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperationVentingAnswer", RuleVariableTypes.UserInput, winProps.QV4_UnitType_OperationVentingAnswer, RuleSections.Ignore, "Unit Type", "Operation / Venting"))
            sCurrentValue = DataAccess.LookupAttribute(sInstructionValue, String.Empty, String.Empty, "435")
            sGetWindowRuleChoice = sCurrentValue

            AddHistoryLogEntryLookupTableRule(57359, sGetWindowRuleChoice, AssemblyID, InstructionID, , , , , "Screen PSE Standard")
        End If
        oRule.SetMainProperties(55619, 48, 546)
        ' LEFT is a chain of alternatives. Each step is tried only if the ones before it produced
        ' False. A step first checks its assembly and swing orientation, then its own cached
        ' custom condition. If that condition is False, the chain moves on to the next step
        ' instead of stopping.
        mInstructionResult = ((AssemblyID = 29) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Inswing")
        If mInstructionResult Then
            ' The custom condition is evaluated only while its CFNotSet flag is True. Clearing the
            ' flag right after storing the result means any later check of the same name in this
            ' call reads the stored value.
            If winProps.CFNotSet_A11I546C1l Then
                winProps.CF_A11I546C1l = CustomCondition("A11I546C1l", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C1l = False
            End If
            mInstructionResult = winProps.CF_A11I546C1l
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((AssemblyID = 48) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Inswing")
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C2l Then
                    winProps.CF_A11I546C2l = CustomCondition("A11I546C2l", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C2l = False
                End If
                mInstructionResult = winProps.CF_A11I546C2l
            End If
        End If
        If Not mInstructionResult Then
            ' Assembly 49 needs no swing answer; only its custom condition decides.
            mInstructionResult = (AssemblyID = 49)
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C3l Then
                    winProps.CF_A11I546C3l = CustomCondition("A11I546C3l", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C3l = False
                End If
                mInstructionResult = winProps.CF_A11I546C3l
            End If
        End If
        If Not mInstructionResult Then
            ' Outswing on assembly 29 uses the C2r condition, even though this is the LEFT chain.
            ' The l/r suffixes follow the assembly and orientation pairing, not the output side.
            mInstructionResult = ((AssemblyID = 29) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Outswing")
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C2r Then
                    winProps.CF_A11I546C2r = CustomCondition("A11I546C2r", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C2r = False
                End If
                mInstructionResult = winProps.CF_A11I546C2r
            End If
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((AssemblyID = 48) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Outswing")
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C1r Then
                    winProps.CF_A11I546C1r = CustomCondition("A11I546C1r", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C1r = False
                End If
                mInstructionResult = winProps.CF_A11I546C1r
            End If
        End If
        ' LEFT replaces any lookup value set earlier for the same assembly. Example: assembly 48,
        ' Inswing, with C1l False and C2l True gives "LEFT".
        If mInstructionResult Then
            sCurrentValue = "LEFT"
            sGetWindowRuleChoice = sCurrentValue

            AddHistoryLogEntryStandardValueRule(55619, sGetWindowRuleChoice, AssemblyID, InstructionID, , , , , "LEFT")
        End If
        ' RIGHT mirrors the LEFT chain with the condition suffixes swapped. Assembly 29 Inswing
        ' uses C1r, 48 Inswing uses C2r, 49 uses C3r, 29 Outswing uses C2l, and 48 Outswing uses
        ' C1l. Because the cache flags live on winProps, a condition already computed during the
        ' LEFT chain is not recomputed here.
        oRule.SetMainProperties(55622, 48, 546)
        mInstructionResult = ((AssemblyID = 29) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Inswing")
        If mInstructionResult Then
            If winProps.CFNotSet_A11I546C1r Then
                winProps.CF_A11I546C1r = CustomCondition("A11I546C1r", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C1r = False
            End If
            mInstructionResult = winProps.CF_A11I546C1r
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((AssemblyID = 48) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Inswing")
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C2r Then
                    winProps.CF_A11I546C2r = CustomCondition("A11I546C2r", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C2r = False
                End If
                mInstructionResult = winProps.CF_A11I546C2r
            End If
        End If
        If Not mInstructionResult Then
            mInstructionResult = (AssemblyID = 49)
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C3r Then
                    winProps.CF_A11I546C3r = CustomCondition("A11I546C3r", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C3r = False
                End If
                mInstructionResult = winProps.CF_A11I546C3r
            End If
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((AssemblyID = 29) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Outswing")
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C2l Then
                    winProps.CF_A11I546C2l = CustomCondition("A11I546C2l", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C2l = False
                End If
                mInstructionResult = winProps.CF_A11I546C2l
            End If
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((AssemblyID = 48) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_SwingOrientationAnswer, RuleSections.VisibleInDocument, "Unit Type", "Swing Orientation")) = "Outswing")
            If mInstructionResult Then
                If winProps.CFNotSet_A11I546C1l Then
                    winProps.CF_A11I546C1l = CustomCondition("A11I546C1l", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I546C1l = False
                End If
                mInstructionResult = winProps.CF_A11I546C1l
            End If
        End If
        ' Placed after LEFT, so when both chains match, "RIGHT" is what gets returned.
        If mInstructionResult Then
            sCurrentValue = "RIGHT"
            sGetWindowRuleChoice = sCurrentValue

            AddHistoryLogEntryStandardValueRule(55622, sGetWindowRuleChoice, AssemblyID, InstructionID, , , , , "RIGHT")
        End If
        Return sGetWindowRuleChoice
    End Function

    ''' <summary>
    ''' The two tests on sBasePType are exact complements, so exactly one sub-rule runs. A null,
    ''' empty or non-sliding type goes to R68816. Any type containing "Sliding" in any letter case,
    ''' such as "sliding door", goes to R68808.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sGetWindowRuleChoice As String = String.Empty
        Dim clsWN As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrillApp As WeltaRia.AGrilleApp = Nothing
        Wrapping = clsWN.ParentWrapping
        GrillApp = clsWN.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = clsWN
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrillApp
        Dim mInstructionResult As Boolean
        '//Get the winproperties instance corresponding to this window type.
        Dim winProps As New WindowInfo_WNAIV241(clsWN)
        '//Create an Attributes instance for callback to the
        '//NonCS_BillOfMaterials class garbage collection
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' IsNullOrEmpty is tested first so that IndexOf is never called on a Nothing value.
        mInstructionResult = String.IsNullOrEmpty(winProps.sBasePType) OrElse (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        If mInstructionResult Then
            ' The sub-rule receives the running result and returns the updated string. The caller
            ' must assign the return value, because rc is passed ByVal.
            sGetWindowRuleChoice = GetWindowInstructionValue_Case241_R68816(AssemblyID, InstructionID, sGetWindowRuleChoice, oRule, winProps, oAttributes)
        End If
        mInstructionResult = (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If mInstructionResult Then
            sGetWindowRuleChoice = GetWindowInstructionValue_Case241_R68808(AssemblyID, InstructionID, sGetWindowRuleChoice, oRule, winProps, oAttributes)
        End If
        Return sGetWindowRuleChoice
    End Function

    ''' <summary>
    ''' Appends the table 127 lookup of the "Operation / Venting" answer to rc and logs it with the
    ''' Append action. The caller passes an empty rc, so the result is just the looked-up value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R68816(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sCurrentValue As String = String.Empty
        Dim sInstructionValue As String = ""
        oRule.SetMainProperties(28254, 0, 241)
        ' The condition is constant, so this rule always applies once the non-sliding branch is
        ' taken.
        If True Then
            oRule.SetLookupProperties(106, 127, "Screen Handing Door")
            sInstructionValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperationVentingAnswer, RuleSections.Ignore, "Unit Type", "Operation / Venting"))
            sCurrentValue = DataAccess.LookupAttribute(sInstructionValue, String.Empty, String.Empty, "127")
            rc &= sCurrentValue

            AddHistoryLogEntryLookupTableRule(28254, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "Screen Handing Door")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds a code for sliding types in two phases. First, a single letter is chosen by rules
    ''' that overwrite rc, so the last match wins among R, S, T and L. Then segments are appended in
    ''' a fixed order: size part, series part, L/R condition letters, option suffixes and series
    ''' extras. Example: series 1 with positive call width and height starts as "T". It then gains
    ''' the slider sash width code and the call height code before the series 1 sub-rule runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R68808(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim mInstructionResult As Boolean
        Dim sCurrentValue As String = String.Empty
        ' This rule tests iPType in some clauses and iBasePType in others. Base type CMC qualifies
        ' here only outside series 5 and 21. Those two series are picked up by the "S" rule next,
        ' which would overwrite "R" in any case.
        mInstructionResult = ((winProps.iPType <> ProductTypes.CMC) AndAlso (winProps.iSeriesID = 4)) OrElse ((winProps.iPType <> ProductTypes.CMC) AndAlso (winProps.iSeriesID = 2)) OrElse (winProps.iBasePType = ProductTypes.PRW) OrElse (winProps.iBasePType = ProductTypes.PRT) OrElse ((winProps.iSeriesID <> 5) AndAlso (winProps.iBasePType = ProductTypes.CMC) AndAlso (winProps.iSeriesID <> 21)) OrElse ((winProps.iPType <> ProductTypes.CMC) AndAlso (winProps.iSeriesID = 22)) OrElse ((winProps.iPType <> ProductTypes.CMC) AndAlso (winProps.iSeriesID = 23))
        If mInstructionResult Then
            sCurrentValue = "R"
            rc = sCurrentValue

            AddHistoryLogEntryStandardValueRule(68791, rc, AssemblyID, InstructionID, , , , , "R")
        End If
        oRule.SetMainProperties(68790, 0, 241)
        ' Series 5, 21 or 6 give "S" without reading any answer. Otherwise, the branding answer is
        ' compared in turn against "Nuance", "Omega" and "Classic".
        mInstructionResult = (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 6) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.UserInput, winProps.QV3_UnitType_ProductBrandingAnswer, RuleSections.VisibleInDocument, "Unit Type", "Product Branding")) = "Nuance") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.UserInput, winProps.QV3_UnitType_ProductBrandingAnswer, RuleSections.VisibleInDocument, "Unit Type", "Product Branding")) = "Omega") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.UserInput, winProps.QV3_UnitType_ProductBrandingAnswer, RuleSections.VisibleInDocument, "Unit Type", "Product Branding")) = "Classic")
        If mInstructionResult Then
            sCurrentValue = "S"
            rc = sCurrentValue

            AddHistoryLogEntryStandardValueRule(68790, rc, AssemblyID, InstructionID, , , , , "S")
        End If
        ' Series 1 and 18 come last among the letter rules, so "T" or "L" replaces an earlier "R"
        ' or "S" for those series.
        mInstructionResult = (winProps.iSeriesID = 1)
        If mInstructionResult Then
            sCurrentValue = "T"
            rc = sCurrentValue

            AddHistoryLogEntryStandardValueRule(68792, rc, AssemblyID, InstructionID, , , , , "T")
        End If
        mInstructionResult = (winProps.iSeriesID = 18)
        If mInstructionResult Then
            sCurrentValue = "L"
            rc = sCurrentValue

            AddHistoryLogEntryStandardValueRule(68793, rc, AssemblyID, InstructionID, , , , , "L")
        End If
        ' The size segment depends on the signs of the call height and width. If either is
        ' negative, "CUS" is appended. If both are positive, the width and height codes are
        ' appended. If one is zero and neither is negative, nothing is appended. Example: height
        ' -1 and width 30 append only "CUS".
        mInstructionResult = (winProps.DV4_CallHeightValue < 0) OrElse (winProps.DV5_CallWidthValue < 0)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R72231(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        mInstructionResult = (winProps.DV5_CallWidthValue > 0) AndAlso (winProps.DV4_CallHeightValue > 0)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R72229(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The four series tests split every series ID into exactly one group, so exactly one of
        ' these sub-rules runs: 19 or 24, 1, 18, or any other value.
        mInstructionResult = (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R68814(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        mInstructionResult = ((winProps.iSeriesID <> 1) AndAlso (winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24))
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R68805(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        mInstructionResult = (winProps.iSeriesID = 1)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R68807(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        mInstructionResult = (winProps.iSeriesID = 18)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R72357(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The Cl and Cr conditions are independent. If both are True, rc gains "L" and then "R",
        ' in that order.
        If winProps.CFNotSet_AcI240Cl Then
            winProps.CF_AcI240Cl = CustomCondition("AcI240Cl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI240Cl = False
        End If
        mInstructionResult = winProps.CF_AcI240Cl
        If mInstructionResult Then
            sCurrentValue = "L"
            rc &= sCurrentValue

            AddHistoryLogEntryStandardValueRule(68809, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "L")
        End If
        If winProps.CFNotSet_AcI240Cr Then
            winProps.CF_AcI240Cr = CustomCondition("AcI240Cr", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI240Cr = False
        End If
        mInstructionResult = winProps.CF_AcI240Cr
        If mInstructionResult Then
            sCurrentValue = "R"
            rc &= sCurrentValue

            AddHistoryLogEntryStandardValueRule(68810, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "R")
        End If
        oRule.SetMainProperties(74204, 0, 241)
        ' rc is reset to this rule's number before the answer is read, because the rule variable
        ' is evaluated through oRule.
        mInstructionResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenHandleModelAnswer", RuleVariableTypes.UserInput, winProps.QV14_Screen_ScreenHandleModelAnswer, RuleSections.VisibleInDocument, "Screen", "Screen Handle Model")) = "Renaissance")
        If mInstructionResult Then
            sCurrentValue = "-PR"
            rc &= sCurrentValue

            AddHistoryLogEntryStandardValueRule(74204, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "-PR")
        End If
        oRule.SetMainProperties(72419, 0, 241)
        ' All three answers must match, and AndAlso stops reading at the first mismatch. The "Show
        ' Additional Options" label has two spaces and must match as written.
        mInstructionResult = (CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_UnitTypeAnswer", RuleVariableTypes.UserInput, winProps.QV15_UnitType_UnitTypeAnswer, RuleSections.VisibleInDocument, "Unit Type", "Unit Type")) = "Screen Only") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.UserInput, winProps.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.VisibleInDocument, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_DMAScreenVintageAnswer", RuleVariableTypes.UserInput, winProps.QV17_Screen_DMAScreenVintageAnswer, RuleSections.VisibleInDocument, "Screen", "DMA Screen Vintage")) = "Pre 2005")
        If mInstructionResult Then
            sCurrentValue = " (M800)"
            rc &= sCurrentValue

            AddHistoryLogEntryStandardValueRule(72419, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , " (M800)")
        End If
        ' Series 18 gets an extra sub-rule here, after the option suffixes but before "-OXXO".
        mInstructionResult = (winProps.iSeriesID = 18)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R80168(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' AcI240Cr was already computed above, so each step here reuses the cached value. In
        ' effect, "-OXXO" is appended when the base type is CMC, the series is 5, 21 or 18, and
        ' AcI240Cr is True.
        mInstructionResult = ((winProps.iBasePType = ProductTypes.CMC) AndAlso (winProps.iSeriesID = 5))
        If mInstructionResult Then
            If winProps.CFNotSet_AcI240Cr Then
                winProps.CF_AcI240Cr = CustomCondition("AcI240Cr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI240Cr = False
            End If
            mInstructionResult = winProps.CF_AcI240Cr
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((winProps.iBasePType = ProductTypes.CMC) AndAlso (winProps.iSeriesID = 21))
            If mInstructionResult Then
                If winProps.CFNotSet_AcI240Cr Then
                    winProps.CF_AcI240Cr = CustomCondition("AcI240Cr", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI240Cr = False
                End If
                mInstructionResult = winProps.CF_AcI240Cr
            End If
        End If
        If Not mInstructionResult Then
            mInstructionResult = ((winProps.iBasePType = ProductTypes.CMC) AndAlso (winProps.iSeriesID = 18))
            If mInstructionResult Then
                If winProps.CFNotSet_AcI240Cr Then
                    winProps.CF_AcI240Cr = CustomCondition("AcI240Cr", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI240Cr = False
                End If
                mInstructionResult = winProps.CF_AcI240Cr
            End If
        End If
        If mInstructionResult Then
            sCurrentValue = "-OXXO"
            rc &= sCurrentValue

            AddHistoryLogEntryStandardValueRule(88275, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "-OXXO")
        End If
        ' These series-specific tails run last, so anything they append ends up at the end of the
        ' code.
        mInstructionResult = (winProps.iSeriesID = 18)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R85356(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        mInstructionResult = (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24)
        If mInstructionResult Then
            rc = GetWindowInstructionValue_Case241_R89719(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Always appends "CUS". It is reached only when the call height or width is negative.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R72231(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sCurrentValue As String = String.Empty
        If True Then
            sCurrentValue = "CUS"
            rc &= sCurrentValue

            AddHistoryLogEntryStandardValueRule(72230, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "CUS")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends the sash width code taken from the current assembly's "Slider Sash Width Code"
    ''' instruction, then the custom call height code. Width must come before height, because the
    ''' two codes are simply concatenated.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R72229(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sCurrentValue As String = String.Empty
        If True Then
            sCurrentValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width Code")
            rc &= sCurrentValue

            ' Each history entry is written straight after its append, so the logged rc already
            ' includes that piece.
            AddHistoryLogEntryVirtualFunctionRule(68795, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width Code")
            sCurrentValue = CustomBOMValue("SliderGetCallHeightCode", New CustomBOMValueParam(oAttributes))
            rc &= sCurrentValue

            AddHistoryLogEntryCustomFunctionRule(68801, rc, AssemblyID, InstructionID, , , BomHistoryActions.Append, , "SliderGetCallHeightCode")
        End If
        Return rc
    End Function

#End Region

End Class
