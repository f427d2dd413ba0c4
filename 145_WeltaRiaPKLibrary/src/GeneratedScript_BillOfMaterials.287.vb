' Picks the glass instruction value for a case-799 window assembly by running four rule blocks in
' a fixed order and letting each matching block call a builder that produces the string. Each
' block stamps the shared BOMRule with its rule number and tests question answers read through
' CSRuleVariableValue. It then consults a custom condition whose result is cached on the
' WindowInfo_WNAIV799 instance through a CF_ value and its CFNotSet_ flag. The running result rc
' is threaded through the blocks and returned, so the block order decides which builder has the
' last word. The two builders here join a table lookup, the current instruction value and a fixed
' suffix, logging a history entry after each piece.
Imports WeltaRia.RuleDataAccess
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKLibrary.PlantKeyStub
Imports ZALDETIA.Shared
Imports WeltaRia.ParadigmInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Runs the blocks for rules 68008, 90173, 90174 and 84873 in that order. Each matching block
    ''' passes the current rc to its builder and keeps what comes back. When no block matches, the
    ''' incoming rc is returned unchanged. winProps is shared across calls, so its cached custom
    ''' conditions are computed at most once per instance.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R67991(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Reused by every block, and each block reassigns it before testing it, so no result leaks
        ' from one rule into the next.
        Dim bCondition As Boolean
        ' The rule number is set on oRule before that rule's answers are read, so every
        ' CSRuleVariableValue call in this block runs with oRule carrying 68008.
        oRule.SetMainProperties(68008, 0, 0, 0, 0, 0)
        ' Exterior branch: true only when the exterior answer is none of the five listed values.
        ' AndAlso stops at the first match, so an answer of Grey costs one read rather than five.
        bCondition = (Not CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Grey") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Bronze") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Bronze, Low-E/Argon") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Grey, Low-E/Argon") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon")
        If bCondition Then
            ' The CFNotSet_ flag makes the custom condition lazy: it is evaluated only the first
            ' time a branch needs it. The result is then stored in CF_ for every later block and
            ' for later calls that reuse the same winProps.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' The interior branch is tried when the exterior branch failed for either reason: the
        ' glass type is in the list, or the assembly-name condition is false. Together the two
        ' branches make an OR of exterior and interior.
        If Not bCondition Then
            ' Uses the same five excluded values as the exterior test, listed in a different
            ' order, which has no effect on the result.
            bCondition = (Not CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Grey") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Bronze") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Grey, Low-E/Argon") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Bronze, Low-E/Argon") AndAlso (Not CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon")
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' The builder ignores the rc passed in and starts a fresh string, so this result replaces
        ' anything that came before.
        If bCondition Then rc = GetWindowInstructionValue_Case799_R68008(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' Rule 90173 matches the V-Groove, Low-E/Argon answer on either side. That value is one of
        ' those excluded by rule 68008 on the same side, so 68008 and 90173 can both fire only
        ' across sides. For example, an unlisted exterior type with an exterior row and a V-Groove
        ' interior with an interior row gives 90173's value.
        oRule.SetMainProperties(90173, 0, 0, 0, 0, 0)
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Runs only when the exterior test failed. If the interior custom condition has not yet
        ' been computed, it is first evaluated here.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' Like 68008, this builder discards rc, so a match here overrides rule 68008's value.
        If bCondition Then rc = GetWindowInstructionValue_Case799_R90173(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' Rule 90174 covers the other four listed types (Grey, Bronze and their Low-E/Argon
        ' variants). It checks all four against the exterior answer before any against the
        ' interior answer.
        oRule.SetMainProperties(90174, 0, 0, 0, 0, 0)
        ' Each alternative re-reads the answer and needs its own side's assembly-name condition.
        ' The chain stops at the first alternative that is fully true.
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Grey, Low-E/Argon"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Reached after any earlier failure, including when the exterior type matched but the
        ' exterior-row condition was false. In that case the remaining exterior checks simply
        ' compare false and fall through.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Bronze"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Grey"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Exterior Panel Glass Type")) = "Bronze, Low-E/Argon"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        ' Interior alternatives start here and share the cached interior-row condition with rules
        ' 68008 and 90173.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Grey, Low-E/Argon"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Grey"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Bronze"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Quest, winProps.QV10_Glass_InteriorPanelGlassTypeAnswer, RuleSections.NONE, "Glass", "Interior Panel Glass Type")) = "Bronze, Low-E/Argon"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' Rule 90174's value follows from the cumulative rc at this point, which may already hold
        ' a value from rule 68008 or 90173.
        If bCondition Then rc = GetWindowInstructionValue_Case799_R90174(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' Rule 84873 does not depend on glass type. It tests the series number and the
        ' internal-only options answer.
        oRule.SetMainProperties(84873, 0, 0, 0, 0, 0)
        ' Series 18 checks the exterior purchasing condition first and falls back to the interior
        ' one, while series 1 checks interior first and then exterior. For series 1 or 18 with a
        ' Yes answer, the block therefore matches when either purchasing condition is true. Any
        ' other series never matches.
        bCondition = (winProps.iSeriesID = 18) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Quest, winProps.QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.NONE, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes"
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
                ' The condition name has a pipe inside it, unlike the assembly-name conditions. It
                ' is passed to CustomCondition as written.
                winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
        End If
        ' Series 1 first tries the interior purchasing condition. A series-18 unit falls through
        ' this test at the series comparison without reading the answer.
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 1) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Quest, winProps.QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.NONE, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes"
            If bCondition Then
                If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
                    winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
                End If
                bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
            End If
        End If
        ' Second chance for series 18: if the exterior purchasing condition was false, the
        ' interior one decides.
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 18) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Quest, winProps.QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.NONE, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes"
            If bCondition Then
                If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
                    winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
                End If
                bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
            End If
        End If
        ' Second chance for series 1, using the exterior purchasing condition and the same cached
        ' flags as the series-18 tests.
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 1) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Quest, winProps.QV7_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.NONE, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes"
            If bCondition Then
                If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
                    winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
                End If
                bCondition = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
            End If
        End If
        ' Last block, so a match here is the final word on the returned value.
        If bCondition Then rc = GetWindowInstructionValue_Case799_R84873(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' Holds whatever the last matching builder produced, or the caller's original rc if none
        ' matched.
        Return rc
    End Function
    ''' <summary>
    ''' Builds rule 68008's value from three pieces joined in order: the first lookup result, the
    ''' current instruction value, then the fixed suffix. oRule and winProps are accepted but not
    ''' read, and the incoming rc is overwritten by the first piece.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R68008(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim RetVal As String = String.Empty
        ' The guard is constant True, so the three steps always run.
        If (True) Then
            ' The lookup key string is passed unchanged to CustomBOMValue. Its result becomes the
            ' start of rc, and the caller's rc is dropped.
            RetVal = CustomBOMValue("InstTableLookup496(634,635,774)", New CustomBOMValueParam(oAttributes))
            rc = RetVal
            ' Logged as a rule value; the two later pieces are logged as used by default. Each
            ' entry records the cumulative rc at that moment, not only the newest piece.
            AddHistoryLogEntryCustomFunctionRule(67984, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FromRuleValue, BomHistoryTargets.Glass, "InstTableLookup496(634,635,774)")
            RetVal = CustomBOMValue("GETCURRENTAINST774", New CustomBOMValueParam(oAttributes))
            ' Appends to what came before. For example, a lookup result "A" and a current value
            ' "B" give "AB", and the suffix step turns it into "ABMGLSCL".
            rc = rc & RetVal
            AddHistoryLogEntryCustomFunctionRule(90163, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UseByDefault, BomHistoryTargets.Glass, "GETCURRENTAINST774")
            ' A fixed string rather than a custom function, so it is logged through the
            ' standard-value history call instead of the custom-function one.
            RetVal = "MGLSCL"
            rc = rc & RetVal
            AddHistoryLogEntryStandardValueRule(90171, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UseByDefault, BomHistoryTargets.Glass, "MGLSCL")
        End If
        ' Returns the assembled string. An empty piece from either custom call simply adds nothing
        ' to the concatenation.
        Return rc
    End Function
    ''' <summary>
    ''' Same three-step structure as rule 68008's builder, but with a different lookup key,
    ''' different history rule numbers and the suffix MGLSVG. The caller's rc is likewise discarded.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case799_R90173(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV799, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim RetVal As String = String.Empty
        If (True) Then
            ' Differs from the 68008 builder only in the lookup key. The current-instruction piece
            ' that follows is fetched with the same key in both builders.
            RetVal = CustomBOMValue("InstTableLookup498(634,635,774)", New CustomBOMValueParam(oAttributes))
            rc = RetVal
            AddHistoryLogEntryCustomFunctionRule(90185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FromRuleValue, BomHistoryTargets.Glass, "InstTableLookup498(634,635,774)")
            RetVal = CustomBOMValue("GETCURRENTAINST774", New CustomBOMValueParam(oAttributes))
            rc = rc & RetVal
            AddHistoryLogEntryCustomFunctionRule(90186, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UseByDefault, BomHistoryTargets.Glass, "GETCURRENTAINST774")
            ' This suffix is what sets the V-Groove result apart from the 68008 result at the end
            ' of the string.
            RetVal = "MGLSVG"
            rc = rc & RetVal
            AddHistoryLogEntryStandardValueRule(67993, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UseByDefault, BomHistoryTargets.Glass, "MGLSVG")
        End If
        ' Returned to the caller, which stores it as rc before the rule 90174 block is evaluated.
        Return rc
    End Function
End Class
