' Builds a component instruction code string for one window assembly by joining fixed prefixes,
' the current assembly's glass moulding width and height, shape codes, moulding-type codes and a
' looked-up material code. Each rule block reads questionnaire answers through CSRuleVariableValue
' on the shared oRule, after SetMainProperties gives oRule that block's rule number. The block
' then appends its fragment to rc. After each append, a history entry records the rule number and
' the running value of rc, so the log shows how the final string was built step by step. Whether
' door panel or sidelite panel answers drive a block mostly depends on whether winProps.iPType
' equals ProductTypes.pEternalBeauty, and two custom conditions are computed once and cached on
' winProps through their CFNotSet flags.
Option Strict Off

Imports System.StringComparer
Imports WeltaRia.DataAccessInterface
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns the assembled code, with fragments appended strictly in block order, so moving a
    ''' block changes the string. Example: a type other than pEternalBeauty, width 30, height 64,
    ''' door glass size 'Half Moon', door moulding 'PVC Interior / PVC Exterior', moulding neither
    ''' shaped nor included, and a lookup returning 'V' give H-, 30, X, 64, HM, -SGM, -W-, C, V,
    ''' that is 'H-30X64HM-SGM-W-CV'.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case616_R65056(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV616, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds only the latest fragment before it is appended, while rc carries the accumulated
        ' result that the history entries record.
        Dim sCoreReturn As String = String.Empty
        ' Receives the raw moulding answer that the two lookup blocks pass to
        ' DataAccess.LookupAttribute.
        Dim sLookupReturn As String = ""
        ' Carries the outcome of the two conditions that need the cached custom conditions, the
        ' -SGM block and the -UNUSED block.
        Dim bVar As Boolean
        If 1 = 1 Then
            sCoreReturn = "H-"
            ' rc is replaced by the prefix here, so any value the caller passed in rc has no
            ' effect on the result.
            rc = sCoreReturn
            ' The first log entry uses ConcatenateValuePrefix because it starts the string, while
            ' every later entry uses ConcatenateValueDimensionedInstructionValue.
            AddHistoryLogEntryStandardValueRule(49184, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValuePrefix, BomHistoryTargets.ComponentInstruction, "H-")
            ' Fetches the width instruction value of the current assembly through oAttributes and
            ' appends it as returned, with no formatting or rounding applied here.
            sCoreReturn = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Width")
            rc += sCoreReturn
            AddHistoryLogEntryVirtualFunctionRule(49185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Width")
            ' The literal X separates the two dimensions, so a width of 30 and a height of 64
            ' produce 'H-30X64'.
            sCoreReturn = "X"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49187, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "X")
            ' The height is appended last in this block, so the string always starts with H-, the
            ' width, X and the height before any shape code.
            sCoreReturn = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Height")
            rc += sCoreReturn
            AddHistoryLogEntryVirtualFunctionRule(49186, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Height")
        End If

        ' Question - Strong Option 'Round Top' - Glass Size (Answer)
        oRule.SetMainProperties(49201, , 616)
        ' The empty Then branch means RT is appended only when this whole condition is false. That
        ' happens in two cases: the type is not pEternalBeauty and the door glass size answer
        ' contains 'Round Top', or the type is pEternalBeauty and the sidelite answer contains it.
        ' The IsNullOrEmpty test comes first and OrElse short-circuits, so IndexOf never runs on
        ' an empty or Nothing answer.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Round Top", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round Top", _
                                                                                                                                                                                                    StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) Then
        Else
            ' Each shape block tests its own substring on its own, so an answer containing both
            ' 'Round Top' and 'Arch' appends RT and later AR, in that order.
            sCoreReturn = "RT"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49201, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "RT")
        End If

        ' Question - Strong Option 'Half Moon' - Glass Size (Answer)
        oRule.SetMainProperties(49205, , 616)
        ' Uses the same door-or-sidelite selection as the Round Top block, and only the searched
        ' text and the appended code differ.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) Then
        Else
            ' For example, 'H-30X64' with a door answer of 'Half Moon 22x64' becomes 'H-30X64HM'.
            sCoreReturn = "HM"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49205, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "HM")
        End If

        ' Question - Strong Option 'OVAL' - Glass Size (Answer)
        oRule.SetMainProperties(49207, , 616)
        ' The search uses InvariantCultureIgnoreCase, so an answer written as 'Oval' or 'oval'
        ' also matches 'OVAL'.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) Then
        Else
            sCoreReturn = "OV"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49207, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "OV")
        End If

        ' Question - Strong Option 'Scroll Top' - Glass Size (Answer)
        oRule.SetMainProperties(49209, , 616)
        ' The answer only has to contain 'Scroll Top' somewhere, so extra text before or after it
        ' still appends ST.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Scroll Top", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll Top", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) Then
        Else
            sCoreReturn = "ST"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49209, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "ST")
        End If

        ' Question - Strong Option 'Camber Top' - Glass Size (Answer)
        oRule.SetMainProperties(49211, , 616)
        ' Same door-or-sidelite pattern, and it appends CT when the chosen panel's glass size
        ' answer contains 'Camber Top' in any letter case.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Camber Top", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber Top", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) Then
        Else
            sCoreReturn = "CT"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49211, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "CT")
        End If

        ' Question - Strong Option 'Arch' - Glass Size (Answer)
        oRule.SetMainProperties(49213, , 616)
        ' 'Arch' is matched as a substring without regard to case, so any answer that contains
        ' those four letters in a row appends AR after any shape code added earlier.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV2_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))) OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.OptionValue, winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) < 0 _
            ) Then
        Else
            sCoreReturn = "AR"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49213, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "AR")
        End If

        '-Moulding Type
        'Glass Moulding Type
        oRule.SetMainProperties(49189, , 616)
        ' bVar starts true only for a type other than pEternalBeauty whose door moulding answer
        ' differs from 'PVC Interior / Aluminum Ext'. The comparison is exact, so an answer that
        ' differs only in spacing or case counts as different.
        bVar = winProps.iPType <> ProductTypes.pEternalBeauty AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) <> "PVC Interior / Aluminum Ext"
        If bVar Then
            ' IsGlassMouldingShaped is evaluated through CustomCondition only while its CFNotSet
            ' flag is still set. The result is then stored on winProps and the flag is cleared, so
            ' the sidelite path below and any later check on the same winProps reuse the stored
            ' value.
            If winProps.CFNotSet_IsGlassMouldingShaped Then
                winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsGlassMouldingShaped = False
            End If
            ' A shaped moulding cancels the door path, so -SGM is added only for moulding that is
            ' not shaped.
            bVar = Not winProps.CF_IsGlassMouldingShaped
        End If
        ' The sidelite path is tried only when the door path gave false, and it requires the type
        ' to be pEternalBeauty, so at most one of the two paths can turn bVar true.
        If Not bVar Then
            ' Mirrors the door test on the sidelite moulding answer, with the same exact
            ' comparison against 'PVC Interior / Aluminum Ext'.
            bVar = winProps.iPType = ProductTypes.pEternalBeauty AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) <> "PVC Interior / Aluminum Ext"
            If bVar Then
                If winProps.CFNotSet_IsGlassMouldingShaped Then
                    winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsGlassMouldingShaped = False
                End If
                bVar = Not winProps.CF_IsGlassMouldingShaped
            End If
        End If
        ' Append -SGM when either path ended true. With a door answer of 'Contemporary PVC' on a
        ' non-pEternalBeauty type and no shaped moulding, 'H-30X64' becomes 'H-30X64-SGM'.
        If bVar Then
            sCoreReturn = "-SGM"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49189, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "-SGM")
        End If

        'Glass Moulding Type
        oRule.SetMainProperties(49191, , 616)
        ' Appends -EGM when the chosen panel's moulding answer equals 'PVC Interior / Aluminum
        ' Ext', which the -SGM test requires to differ. So for a given answer at most one of -SGM
        ' and -EGM is added, and neither is added for a shaped moulding of another kind.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            (CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "PVC Interior / Aluminum Ext")) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / Aluminum Ext" _
            ) Then
            sCoreReturn = "-EGM"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49191, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "-EGM")
        End If

        ' The condition is always true, so -W- is always appended after any shape and
        ' moulding-type codes.
        If 1 = 1 Then
            sCoreReturn = "-W-"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(49194, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "-W-")
        End If

        ' Question - Strong Option ''
        oRule.SetMainProperties(72181, , 616)
        ' Uses the same door-or-sidelite selection by product type, but with an exact equality
        ' test. C, M, N and W below each compare the same answer with a different literal, so for
        ' a given answer at most one of those four codes follows -W-.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior" _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior" _
            ) Then
            sCoreReturn = "C"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(72181, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "C")
        End If

        ' Question - Strong Option ''
        oRule.SetMainProperties(76679, , 616)
        ' Appends M only for an exact match on 'Contemporary PVC' in the chosen panel's moulding
        ' answer.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Contemporary PVC" _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary PVC" _
            ) Then
            sCoreReturn = "M"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(76679, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "M")
        End If


        ' Question - Contemporary series-Aluminium Exterior/PVC Interior
        oRule.SetMainProperties(86971, , 616)
        ' Appends N only for an exact match on 'Contemporary Aluminum Ext/PVC Int' in the chosen
        ' panel's moulding answer.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int" _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary Aluminum Ext/PVC Int" _
            ) Then
            sCoreReturn = "N"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(86971, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "N")
        End If

        ' Question - Strong Option ''
        oRule.SetMainProperties(76680, , 616)
        ' Appends W only for an exact match on 'Stainable Woodgrain Glass Moulding'. This is a
        ' separate W from the fixed '-W-' above, so such an answer yields '-W-W'.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding" _
            ) AndAlso ( _
            winProps.iPType <> ProductTypes.pEternalBeauty OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding" _
            ) Then
            sCoreReturn = "W"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(76680, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "W")
        End If

        ' Lookup - Lookup GlassMould (Glass Moulding Material Code DOOR) from Glass Moulding (Answer)
        oRule.SetMainProperties(49199, , 616)
        ' This door lookup runs for every type other than pEternalBeauty, and the sidelite lookup
        ' below runs only for pEternalBeauty, so exactly one material lookup is appended per call.
        If ( _
            winProps.iPType <> ProductTypes.pEternalBeauty _
            ) Then
            ' The lookup properties must be set before reading the answer, because this read
            ' passes RuleSections.LookupTable and happens while oRule carries those lookup
            ' settings.
            oRule.SetLookupProperties(331, 378, "Glass Moulding Material Code DOOR")
            sLookupReturn = CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, RuleSections.LookupTable, "Door Panel", "Glass Moulding"))
            ' The '378' passed here matches the second number given to SetLookupProperties above.
            ' Whatever LookupAttribute returns is appended unchanged.
            sCoreReturn = DataAccess.LookupAttribute(sLookupReturn, String.Empty, String.Empty, "378")
            rc += sCoreReturn
            AddHistoryLogEntryLookupTableRule(49199, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "Glass Moulding Material Code DOOR")
        End If

        ' Lookup - Lookup GlassMould (Glass Moulding Material SIDELITE) from Glass Moulding (Answer)
        oRule.SetMainProperties(49200, , 616)
        ' The sidelite counterpart of the door lookup, taken only when the type is pEternalBeauty.
        If ( _
            winProps.iPType = ProductTypes.pEternalBeauty _
            ) Then
            oRule.SetLookupProperties(332, 379, "Glass Moulding Material SIDELITE")
            sLookupReturn = CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.LookupTable, "Sidelite Panel", "Sidelite Glass Moulding"))
            ' The '379' passed here matches the second number given to SetLookupProperties above,
            ' and the result is appended unchanged.
            sCoreReturn = DataAccess.LookupAttribute(sLookupReturn, String.Empty, String.Empty, "379")
            rc += sCoreReturn
            AddHistoryLogEntryLookupTableRule(49200, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "Glass Moulding Material SIDELITE")
        End If

        ' Question - Moulding=PVC Interior/PVC Exterior (Answer)
        oRule.SetMainProperties(85644, , 616)
        ' Unlike the earlier blocks, this test does not look at the product type. It checks the
        ' door moulding answer first and falls back to the sidelite answer, both compared exactly
        ' with 'PVC Interior / PVC Exterior'.
        bVar = CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV11_DoorPanel_GlassMouldingAnswer, , "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior"
        If bVar Then
            ' IsGlassMouldingIncluded is cached on winProps the same way as IsGlassMouldingShaped.
            ' It is evaluated at most once while its CFNotSet flag is set, and the stored value is
            ' reused afterwards.
            If winProps.CFNotSet_IsGlassMouldingIncluded Then
                winProps.CF_IsGlassMouldingIncluded = CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsGlassMouldingIncluded = False
            End If
            bVar = winProps.CF_IsGlassMouldingIncluded
        End If
        ' The sidelite answer is consulted only when the door path gave false. This covers a door
        ' answer that does not match as well as a match that is not included.
        If Not bVar Then
            bVar = CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OptionValue, winProps.QV12_SidelitePanel_SideliteGlassMouldingAnswer, , "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior"
            If bVar Then
                If winProps.CFNotSet_IsGlassMouldingIncluded Then
                    winProps.CF_IsGlassMouldingIncluded = CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsGlassMouldingIncluded = False
                End If
                bVar = winProps.CF_IsGlassMouldingIncluded
            End If
        End If
        ' Appends -UNUSED only when a matching panel answer exists and IsGlassMouldingIncluded is
        ' true, so with the condition false the string ends with the material lookup value.
        If bVar Then
            sCoreReturn = "-UNUSED"
            rc += sCoreReturn
            AddHistoryLogEntryStandardValueRule(85644, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ConcatenateValueDimensionedInstructionValue, BomHistoryTargets.ComponentInstruction, "-UNUSED")
        End If

        ' Returns the accumulated rc, whose last history entry already recorded this same value.
        Return rc
    End Function

End Class
