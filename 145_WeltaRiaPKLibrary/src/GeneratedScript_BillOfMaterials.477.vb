' Builds a Part ID string for case 287 by running a fixed sequence of rule blocks. Each block
' appends a suffix to rc when its condition holds and records that in the BOM history log.
' Conditions combine AssemblyID, the product type and series fields of winProps, the Operating
' Panel (Exterior View) answer read through CSRuleVariableValue, and two custom conditions that
' are evaluated lazily and cached on winProps. Before each group of blocks,
' oRule.SetMainProperties sets the rule values that the following lookups receive. Near the end,
' rc is handed to further case-287 methods of the class and replaced by what they return, so the
' suffix order follows the block order.
Imports ZALDETIA.DataLayer
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    'This portion of the class contains functions used to calculate Part ID values for BOMs.
    Private Function GetWindowPartIDValue_Case287_R67612(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the suffix chosen by the current block. It is overwritten by each block that fires
        ' and is only a temporary; the running result is carried in rc.
        Dim newRC As String = String.Empty
        ' Lazy wrapper for the "AcI1038CRen" custom condition. The conditions below use AndAlso
        ' and OrElse, so this is only called when the terms before it have already passed, and a
        ' configuration that never reaches it never evaluates it.
        Dim checkAcI1038CRen As Func(Of Boolean) = Function()
                                                       ' CFNotSet_AcI1038CRen marks that no result is
                                                       ' cached yet. Once it is cleared, later checks in
                                                       ' this method reuse the stored result instead of
                                                       ' calling CustomCondition again.
                                                       If winProps.CFNotSet_AcI1038CRen Then
                                                           ' Evaluates the condition by name against a
                                                           ' parameter object built from oAttributes, and
                                                           ' stores the result on winProps so the remaining
                                                           ' blocks can share it.
                                                           winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                                                           ' Cleared only after the value is stored, so a
                                                           ' CustomCondition call that throws leaves the flag
                                                           ' set and the next check tries again.
                                                           winProps.CFNotSet_AcI1038CRen = False
                                                       End If
                                                       ' Returns either the cached result or the one just
                                                       ' computed; both paths give the same value for the
                                                       ' rest of this method.
                                                       Return winProps.CF_AcI1038CRen
                                                   End Function
        ' Same lazy, cached pattern as checkAcI1038CRen, but for the "AcI631Cmo" custom condition,
        ' using its own pair of flag and value fields on winProps.
        Dim checkAcI631Cmo As Func(Of Boolean) = Function()
                                                     ' Its flag is separate from the other condition's,
                                                     ' so evaluating one never marks the other as
                                                     ' computed.
                                                     If winProps.CFNotSet_AcI631Cmo Then
                                                         ' Built from the same oAttributes as the other
                                                         ' condition; only the condition name differs.
                                                         winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                                                         ' Cleared after the store, so this condition is
                                                         ' looked up at most once per method call when it
                                                         ' succeeds.
                                                         winProps.CFNotSet_AcI631Cmo = False
                                                     End If
                                                     ' Gives the cached value, which the SMO, SFX, M and
                                                     ' F blocks test with opposite signs.
                                                     Return winProps.CF_AcI631Cmo
                                                 End Function

' Sets the rule context for the next four blocks. CSRuleVariableValue receives oRule, so these
' values are what its lookups see. The history entries in this group carry 67600, 62335, 62336 and
' 64544, so the logged number is not always the one set here.
oRule.SetMainProperties(67600, 0, 0, 287, 0, 0) 

'Check Custom Conditions
If ( _
(CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.ANSWER, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Garden, "Garden", "Door Model")) = "Full Glass" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iSeriesID = 4 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iSeriesID = 5 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iSeriesID = 22 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iSeriesID = 21 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
) Then
' Reached for any "Full Glass" Door Model answer regardless of assembly, or for AssemblyID 131
' with a Left Operating Panel answer in series 4 or 22 unconditionally, or in series 5 or 21 only
' when AcI1038CRen holds.
newRC = "S"
' Appends rather than replaces, so several blocks can contribute. For example, an incoming "X"
' that meets this block and the F and --L blocks ends as "XSF--L".
rc += newRC
' Logs the rule number, the rc value after the append, the assembly and part, and the suffix just
' applied.
AddHistoryLogEntryStandardValueRule(67600, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "S")
End If

'Check Custom Conditions
If ( _
(winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso Not checkAcI1038CRen() _
AndAlso checkAcI631Cmo() _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso Not checkAcI1038CRen() _
AndAlso checkAcI631Cmo() _
) _
) Then
' Only iPType 24 in series 5 or 21, with AcI1038CRen false and AcI631Cmo true. The SFX block tests
' the same terms with AcI631Cmo false, so for these series the two suffixes never both apply.
newRC = "SMO"
' Appended after any S suffix from the block above.
rc += newRC
' The history entry names rule 62335, while oRule still carries the 67600 settings.
AddHistoryLogEntryStandardValueRule(62335, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "SMO")
End If

'Check Custom Conditions
If ( _
(winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso Not checkAcI1038CRen() _
AndAlso Not checkAcI631Cmo() _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso Not checkAcI1038CRen() _
AndAlso Not checkAcI631Cmo() _
) _
OrElse (winProps.iSeriesID <> 4 _
AndAlso winProps.iPType = 27 _
AndAlso winProps.iSeriesID <> 22 _
) _
) Then
' Either the AcI631Cmo-false twin of the SMO block, or iPType 27 in any series other than 4 and
' 22. For example, iPType 27 with series 5 gives SFX without any custom condition being evaluated.
newRC = "SFX"
' Can follow S, but not SMO, in the same result.
rc += newRC
' Logged under rule 62336.
AddHistoryLogEntryStandardValueRule(62336, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "SFX")
End If

'Check Custom Conditions
If ( _
(winProps.iPType <> 24 _
AndAlso winProps.iPType <> 25 _
AndAlso checkAcI631Cmo() _
) _
) Then
' Applies for any iPType other than 24 and 25 when AcI631Cmo holds. Because the type tests come
' first, the custom condition is never evaluated for types 24 and 25 here.
newRC = "M"
' This M can be followed by a second M from the next group, since that group tests AssemblyID and
' iBasePType independently of this one.
rc += newRC
' Logged under rule 64544.
AddHistoryLogEntryStandardValueRule(64544, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "M")
End If

' Switches the rule context to 67983 before the next block reads the Operating Panel answer.
oRule.SetMainProperties(67983, 0, 0, 287, 0, 0) 

'Check Custom Conditions
If ( _
(AssemblyID = 130 _
AndAlso winProps.iBasePType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating" _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iBasePType = 25 _
AndAlso Not (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)"))) _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Center", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
) _
OrElse (AssemblyID = 132 _
AndAlso winProps.iBasePType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
) _
OrElse (AssemblyID = 132 _
AndAlso winProps.iBasePType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" _
) _
OrElse (AssemblyID = 130 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 4 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 4 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
OrElse (AssemblyID = 130 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
OrElse (AssemblyID = 130 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 22 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 22 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
OrElse (AssemblyID = 130 _
AndAlso winProps.iBasePType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
) Then
' For iBasePType 25, the choice depends on AssemblyID and on the Center Panel answers. For
' iBasePType 24, assembly 130 pairs with a Left answer and 131 with a Right answer in series 4, 5,
' 21 and 22, and series 5 and 21 also require AcI1038CRen. For example, assembly 130, base type
' 24, series 22 and a Left answer give M.
newRC = "M"
' Appended after whatever the 67600 group produced.
rc += newRC
' Logged under the same number that was just set on oRule.
AddHistoryLogEntryStandardValueRule(67983, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "M")
End If

' The F block below reads the Operating Panel answer under these settings.
oRule.SetMainProperties(67604, 0, 0, 287, 0, 0) 

'Check Custom Conditions
If ( _
(winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 4 _
AndAlso Not checkAcI631Cmo() _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 22 _
AndAlso Not checkAcI631Cmo() _
) _
OrElse (AssemblyID = 130 _
AndAlso winProps.iPType = 26 _
) _
OrElse (AssemblyID = 131 _
AndAlso winProps.iPType = 26 _
) _
OrElse (AssemblyID = 132 _
AndAlso winProps.iPType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" _
) _
OrElse (AssemblyID <> 132 _
AndAlso winProps.iPType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
) _
OrElse (AssemblyID <> 132 _
AndAlso winProps.iPType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" _
) _
OrElse (winProps.iPType = 27 _
AndAlso winProps.iSeriesID = 4 _
) _
OrElse (winProps.iPType = 27 _
AndAlso winProps.iSeriesID = 22 _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso checkAcI1038CRen() _
AndAlso Not checkAcI631Cmo() _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso checkAcI1038CRen() _
AndAlso Not checkAcI631Cmo() _
) _
) Then
' Covers iPType 26 for assemblies 130 and 131; iPType 27 in series 4 or 22; iPType 24 without
' AcI631Cmo in series 4 and 22, or in series 5 and 21 only when AcI1038CRen holds. For iPType 25,
' assembly 132 takes the non-Center answers and the other assemblies take the Center Left or Right
' answers.
newRC = "F"
' For example, iPType 24 in series 4 with AcI631Cmo false adds F after an S from the first block.
rc += newRC
' Logged under rule 67604.
AddHistoryLogEntryStandardValueRule(67604, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "F")
End If


' Sets the context for the left-hand suffix block.
oRule.SetMainProperties(68332, 0, 0, 287, 0, 0) 

'Check Custom Conditions
If ( _
(winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 4 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 22 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
) Then
' Only iPType 24 with a Left answer, in series 4 or 22 unconditionally, or in series 5 or 21 when
' AcI1038CRen holds. The next block needs a Right answer, so --L and --R are mutually exclusive.
newRC = "--L"
' This is the last suffix added in the traced example, giving "XSF--L".
rc += newRC
' Logged under rule 68332.
AddHistoryLogEntryStandardValueRule(68332, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "--L")
End If

' Sets the context for the right-hand mirror of the previous block.
oRule.SetMainProperties(68352, 0, 0, 287, 0, 0) 

'Check Custom Conditions
If ( _
(winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 4 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 5 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 22 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
) _
OrElse (winProps.iPType = 24 _
AndAlso winProps.iSeriesID = 21 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
AndAlso checkAcI1038CRen() _
) _
) Then
' The same series and custom-condition pattern as --L, but with the Right Operating Panel answer.
newRC = "--R"
' Added after F when both apply, for example iPType 24, series 22 and a Right answer give F then
' --R.
rc += newRC
' Logged under rule 68352.
AddHistoryLogEntryStandardValueRule(68352, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartIDValueApplied, BomHistoryTargets.PartID, "--R")
End If

' The current rc goes in and the returned string replaces it, so that method can only build on the
' suffixes already added. No SetMainProperties call precedes it, so oRule still holds the 68352
' settings at this point.
If winProps.iBasePType = 27 Then rc = GetWindowPartIDValue_Case287_R72465(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

' Unlike the earlier calls, the fourth argument here is 0 rather than 287.
oRule.SetMainProperties(67623, 0, 0, 0, 0, 0) 

'Check Custom Conditions
If ( _
(winProps.iPType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" _
) _
) Then rc = GetWindowPartIDValue_Case287_R67623(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

' Also passes 0 as the fourth argument, for the Center Panel branch below.
oRule.SetMainProperties(67625, 0, 0, 0, 0, 0) 

'Check Custom Conditions
If ( _
(winProps.iPType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
) _
OrElse (winProps.iPType = 25 _
AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ANSWER, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" _
) _
) Then rc = GetWindowPartIDValue_Case287_R67625(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

' Runs for iPType 26, which earlier also triggered F for assemblies 130 and 131, and again
' continues from the current rc.
If winProps.iPType = 26 Then rc = GetWindowPartIDValue_Case287_R67633(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        ' If no block matched, the incoming rc is returned unchanged. Otherwise it holds every
        ' suffix in block order.
        Return rc
    End Function
End Class
