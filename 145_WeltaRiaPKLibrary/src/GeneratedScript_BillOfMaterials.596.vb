' Builds bill-of-materials instruction text for product case 417 by passing a running string, rc,
' through chains of rule functions. Each step either replaces rc or appends to it, based on
' assembly and part IDs, question answers read through CSRuleVariableValue, or named custom
' conditions and custom values. Every change is written to the BOM history, tagged with a rule
' number and a replace or concatenate action. Custom condition results are cached on winProps: a
' CFNotSet_ flag is cleared after the first evaluation, so later checks against the same winProps
' reuse the stored CF_ value. Control flows along fixed chains: R66268 gates R66269, R68024 hands
' off to R84875, and R84875 hands off to R90421.
Imports System.Reflection
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Code for Sliding Door Window type (419)"
#Region "Code for Grille Application Q419_GrilleApplication"

#Region "Code for Grille Application Q419_GrilleApplication - Grille Type Q424_GrilleType - 29"
    ''' <summary>
    ''' Gate for the multipoint hardware text. It passes only when AssemblyID is 17, 30, 31 or 32
    ''' and both cached conditions AcI621Cf and AcI621Csa are False. For example, AssemblyID 30 with
    ''' both conditions False fails the first group on the ID test, then succeeds in the second
    ''' group, so R66269 runs. AssemblyID 5 fails every group, and rc comes back exactly as passed
    ''' in.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66268(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' First group: the condition checks below run only when the ID matches, because each one
        ' is guarded by conditionMet.
        Dim conditionMet As Boolean = AssemblyID = 17
        If conditionMet Then
            ' CustomCondition is called only while the NotSet flag is True; clearing the flag
            ' makes the repeated checks in the later groups reuse the stored result instead of
            ' evaluating again.
            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If
            conditionMet = Not winProps.CF_AcI621Cf
        End If
        If conditionMet Then
            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If
            conditionMet = Not winProps.CF_AcI621Csa
        End If
        ' Fallback groups run only after the previous group failed. AssemblyID does not change and
        ' the cached flags give the same answers, so each group can succeed only for its own ID.
        ' For example, ID 17 with AcI621Cf True fails here on the ID test rather than on the
        ' condition.
        If Not conditionMet Then
            conditionMet = AssemblyID = 30
            If conditionMet Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                conditionMet = Not winProps.CF_AcI621Cf
            End If
            If conditionMet Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                conditionMet = Not winProps.CF_AcI621Csa
            End If
        End If
        If Not conditionMet Then
            conditionMet = AssemblyID = 31
            If conditionMet Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                conditionMet = Not winProps.CF_AcI621Cf
            End If
            If conditionMet Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                conditionMet = Not winProps.CF_AcI621Csa
            End If
        End If
        If Not conditionMet Then
            conditionMet = AssemblyID = 32
            If conditionMet Then
                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If
                conditionMet = Not winProps.CF_AcI621Cf
            End If
            If conditionMet Then
                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If
                conditionMet = Not winProps.CF_AcI621Csa
            End If
        End If
        ' Only a passing gate changes rc. The value returned by R66269 replaces the caller's rc,
        ' which already contains everything R66269 appended.
        If conditionMet Then
            rc = GetWindowPartInstructionValue_Case417_R66269(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Appends hardware text to rc, never replaces it. The multipoint suffix is always added, then
    ''' handle-model and backset fragments follow. The two backset tests are logical complements
    ''' (Masonite and not Rhino, against Rhino or not Masonite), so one backset fragment is added as
    ''' long as the lookups return the same answers each time. For example, with Rhino and Masonite
    ''' the result is rc &amp; " -WITH MULTIPOINT RHINO 60MM BACKSET".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R66269(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempString As String = String.Empty
        If True Then
            tempString = " -WITH MULTIPOINT"
            rc = rc & tempString
            ' The history entry records the full rc after concatenation, plus the appended
            ' fragment as its own argument; the same pattern is repeated for every step below.
            AddHistoryLogEntryStandardValueRule(66267, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " -WITH MULTIPOINT")
        End If

        ' The rule number set on oRule before each lookup is the same number used in that block's
        ' history entry, which keeps the two aligned. Keep them matching when adding or
        ' renumbering rules.
        oRule.SetMainProperties(66270, 0, 0, 0, 417, 0)
        ' The handle model answer is compared against literal text, so a single answer can match
        ' at most one of the two handle branches below.
        If CSRuleVariableValue(oRule, New RuleVariable("QV44_Hardware_MultiPointHandleModelAnswer", RuleVariableTypes.Question, winProps.QV44_Hardware_MultiPointHandleModelAnswer, RuleSections.None, "Hardware", "Multi-Point Handle Model")) = "Secure Automatic with Lever" Then
            tempString = " SECURY AUTOMATIC INSTALLED"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(66270, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " SECURY AUTOMATIC INSTALLED")
        End If

        oRule.SetMainProperties(66271, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV44_Hardware_MultiPointHandleModelAnswer", RuleVariableTypes.Question, winProps.QV44_Hardware_MultiPointHandleModelAnswer, RuleSections.None, "Hardware", "Multi-Point Handle Model")) = "Rhino" Then
            tempString = " RHINO"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(66271, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " RHINO")
        End If

        oRule.SetMainProperties(66272, 0, 0, 0, 417, 0)
        ' AndAlso short-circuits, so the handle model is read only when the manufacturer is
        ' Masonite.
        If CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.None, "Door Panel", "Fiberglass Slab Manufacturer")) = "Masonite" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV44_Hardware_MultiPointHandleModelAnswer", RuleVariableTypes.Question, winProps.QV44_Hardware_MultiPointHandleModelAnswer, RuleSections.None, "Hardware", "Multi-Point Handle Model")) <> "Rhino" Then
            tempString = " 50MM BACKSET"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(66272, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " 50MM BACKSET")
        End If

        oRule.SetMainProperties(66273, 0, 0, 0, 417, 0)
        ' OrElse short-circuits, so the manufacturer is read only when the handle model is not
        ' Rhino.
        If CSRuleVariableValue(oRule, New RuleVariable("QV44_Hardware_MultiPointHandleModelAnswer", RuleVariableTypes.Question, winProps.QV44_Hardware_MultiPointHandleModelAnswer, RuleSections.None, "Hardware", "Multi-Point Handle Model")) = "Rhino" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.None, "Door Panel", "Fiberglass Slab Manufacturer")) <> "Masonite" Then
            tempString = " 60MM BACKSET"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(66273, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " 60MM BACKSET")
        End If

        Return rc
    End Function

#End Region

#End Region    '================
#Region "Bifold Door Panel Q419_y167_BifoldDoorPanel"

#Region "Bifold Door Panel Q419_y167_BifoldDoorPanel - Door Panel Wood Kit Type? Q419_y385_DoorPanelWoodKitType - 10"
    ''' <summary>
    ''' Builds a wood kit code. The incoming rc is thrown away and replaced with "KIT-", then at
    ''' most one stain code is appended, because the six compared stain names are all different. For
    ''' example, "Cherry" gives "KIT-CHERRY", and a stain not in the list leaves just "KIT-".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R60646(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempString As String = String.Empty
        If True Then
            tempString = "KIT-"
            ' Plain assignment rather than concatenation, matching the ReplaceExistingValue action
            ' logged below; whatever the caller passed in is lost here.
            rc = tempString
            AddHistoryLogEntryStandardValueRule(60639, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceExistingValue, BomHistoryTargets.BOMValue, "KIT-")
        End If

        oRule.SetMainProperties(60640, 0, 0, 0, 417, 0)
        ' Each stain check sets its own rule number first and appends a shortened code. For
        ' example, "Danish Walnut" becomes "WALNUT" and "Early American" becomes "EARLY".
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_ColorFinish_StainColorAnswer", RuleVariableTypes.Question, winProps.QV48_ColorFinish_StainColorAnswer, RuleSections.None, "Color / Finish", "Stain Color")) = "Danish Walnut" Then
            tempString = "WALNUT"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(60640, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "WALNUT")
        End If

        oRule.SetMainProperties(60641, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_ColorFinish_StainColorAnswer", RuleVariableTypes.Question, winProps.QV48_ColorFinish_StainColorAnswer, RuleSections.None, "Color / Finish", "Stain Color")) = "Cherry" Then
            tempString = "CHERRY"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(60641, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "CHERRY")
        End If

        oRule.SetMainProperties(60642, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_ColorFinish_StainColorAnswer", RuleVariableTypes.Question, winProps.QV48_ColorFinish_StainColorAnswer, RuleSections.None, "Color / Finish", "Stain Color")) = "Teak Natural" Then
            tempString = "TEAKNATURAL"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(60642, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "TEAKNATURAL")
        End If

        oRule.SetMainProperties(60643, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_ColorFinish_StainColorAnswer", RuleVariableTypes.Question, winProps.QV48_ColorFinish_StainColorAnswer, RuleSections.None, "Color / Finish", "Stain Color")) = "Fruitwood" Then
            tempString = "FRUITWOOD"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(60643, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "FRUITWOOD")
        End If

        oRule.SetMainProperties(60644, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_ColorFinish_StainColorAnswer", RuleVariableTypes.Question, winProps.QV48_ColorFinish_StainColorAnswer, RuleSections.None, "Color / Finish", "Stain Color")) = "Dark Mahogany" Then
            tempString = "MAHOGANY"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(60644, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "MAHOGANY")
        End If

        oRule.SetMainProperties(60645, 0, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV48_ColorFinish_StainColorAnswer", RuleVariableTypes.Question, winProps.QV48_ColorFinish_StainColorAnswer, RuleSections.None, "Color / Finish", "Stain Color")) = "Early American" Then
            tempString = "EARLY"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(60645, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "EARLY")
        End If

        Return rc
    End Function

#End Region

#End Region    '================
#Region "Panel Glass Q419_y189_PanelGlass"

#Region "Panel Glass Q419_y189_PanelGlass - Supplier Description Q504_SupplierDescription - 3"
    ''' <summary>
    ''' Replaces rc entirely with the result of the custom value
    ''' GetPurchaseDescription_SwitchSupplier. The history entry is logged as a custom-function rule
    ''' under its own rule number, with the function name as the logged source.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R67419(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempString As String = String.Empty
        If True Then
            tempString = CustomBOMValue("GetPurchaseDescription_SwitchSupplier", New CustomBOMValueParam(oAttributes))
            rc = tempString
            AddHistoryLogEntryCustomFunctionRule(76261, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceExistingValue, BomHistoryTargets.BOMValue, "GetPurchaseDescription_SwitchSupplier")
        End If

        Return rc
    End Function

#End Region

#Region "Panel Glass Q419_y189_PanelGlass - Panel Glass Description Q331_PanelGlassDescription - 7"
    ''' <summary>
    ''' Assembles a glass description in a fixed order: two custom dimensions separated by an inch
    ''' mark and " x ", a part-specific fragment, " MM ", a part-specific pane type, and tempered
    ''' and tolerance text. For example, part 75 gives roughly [634]" x [635]" [773] MM [interior
    ''' pane type] TEMPERED CUTTING TOLERANCE + 0", - 1/16" (Width/Height). The finished string may
    ''' then be replaced by the sliding-product chain at the end.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R68024(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempString As String = String.Empty
        If True Then
            tempString = CustomBOMValue("GETCURRENTAINST634", New CustomBOMValueParam(oAttributes))
            ' The description starts from scratch here, so any rc passed in is discarded.
            rc = tempString
            AddHistoryLogEntryCustomFunctionRule(68021, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceExistingValue, BomHistoryTargets.BOMValue, "GETCURRENTAINST634")
            ' The doubled quote in the VB literal yields a single inch mark, so this appends `" x
            ' ` between the two dimension values.
            tempString = """ x "
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(68022, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, """ x ")
            tempString = CustomBOMValue("GETCURRENTAINST635", New CustomBOMValueParam(oAttributes))
            rc = rc & tempString
            AddHistoryLogEntryCustomFunctionRule(68023, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "GETCURRENTAINST635")
            tempString = """ "
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(68028, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, """ ")
        End If

        ' Parts 75, 76 and 446 each get one fragment before " MM ". Any other part gets none, so "
        ' MM " follows the `" ` directly.
        If PartID = 75 Then
            tempString = CustomBOMValue("GETCURRENTAINST773", New CustomBOMValueParam(oAttributes))
            rc = rc & tempString
            AddHistoryLogEntryCustomFunctionRule(68025, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "GETCURRENTAINST773")
        End If

        If PartID = 76 Then
            tempString = CustomBOMValue("GETCURRENTAINST774", New CustomBOMValueParam(oAttributes))
            rc = rc & tempString
            AddHistoryLogEntryCustomFunctionRule(68026, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "GETCURRENTAINST774")
        End If

        If PartID = 446 Then
            ' Part 446 uses the fixed text "3" in place of a custom lookup.
            tempString = "3"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(68027, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "3")
        End If

        If True Then
            tempString = " MM "
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(68029, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " MM ")
        End If

        ' Pane type is taken from another instruction of the current assembly: interior for 75,
        ' middle for 446 and exterior for 76. These are the same three IDs tested above, so each
        ' of them gets exactly one fragment and one pane type.
        If PartID = 75 Then
            tempString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Interior Pane Type")
            rc = rc & tempString
            AddHistoryLogEntryVirtualFunctionRule(90565, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Interior Pane Type")
        End If

        If PartID = 446 Then
            tempString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Middle Pane Type")
            rc = rc & tempString
            AddHistoryLogEntryVirtualFunctionRule(90566, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Middle Pane Type")
        End If

        If PartID = 76 Then
            tempString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Exterior Pane Type")
            rc = rc & tempString
            AddHistoryLogEntryVirtualFunctionRule(90567, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Exterior Pane Type")
        End If

        If True Then
            tempString = " TEMPERED"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(72850, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " TEMPERED")
            ' Doubled quotes produce inch marks, so the appended text reads + 0", - 1/16"
            ' (Width/Height).
            tempString = " CUTTING TOLERANCE + 0"", - 1/16"" (Width/Height)"
            rc = rc & tempString
            AddHistoryLogEntryStandardValueRule(72851, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConcatenateWithExistingValue, BomHistoryTargets.BOMValue, " CUTTING TOLERANCE + 0"", - 1/16"" (Width/Height)")
        End If

        ' The IsNullOrEmpty test keeps IndexOf from running on Nothing. The match is
        ' case-insensitive and can sit anywhere in sPType, so "Patio SLIDING Door" qualifies.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            rc = GetWindowPartInstructionValue_Case417_R84875(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Passes rc on to R90421 only for parts other than 75, 446 and 76, and only when the glass
    ''' type answer is "Prime LowE". In every other case it returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R84875(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90421, 0, 0, 0, 0, 0)
        ' AndAlso short-circuits, so the glass type lookup runs only after all three part-ID tests
        ' pass.
        If PartID <> 75 AndAlso PartID <> 446 AndAlso PartID <> 76 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV50_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV50_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            rc = GetWindowPartInstructionValue_Case417_R90421(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Uses the cached custom condition AcI799Cpto. When that condition is False, the description
    ''' built so far is replaced with GetRoboverGlassDescription. When it is True, rc is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R90421(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempString As String = String.Empty
        ' The result is cached on winProps like the AcI621 conditions, so a second call with the
        ' same winProps skips CustomCondition.
        If winProps.CFNotSet_AcI799Cpto Then
            winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI799Cpto = False
        End If
        If Not winProps.CF_AcI799Cpto Then
            tempString = CustomBOMValue("GetRoboverGlassDescription", New CustomBOMValueParam(oAttributes))
            ' Assignment, not concatenation: all the text R68024 assembled, including the tempered
            ' and tolerance suffixes, is discarded. This matches the ReplaceExistingValue action
            ' in the history entry.
            rc = tempString
            AddHistoryLogEntryCustomFunctionRule(90078, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ReplaceExistingValue, BomHistoryTargets.BOMValue, "GetRoboverGlassDescription")
        End If

        Return rc
    End Function

#End Region

#End Region

#End Region
End Class
