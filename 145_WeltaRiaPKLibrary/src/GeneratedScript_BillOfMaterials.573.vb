' Computes case-267 part-instruction values through private functions that each take the current
' value rc, may replace or extend it, and return it, so a caller threads one string through a
' series of them. Conditions read answers from the window and grille-application property objects
' through CSRuleVariableValue, after SetMainProperties has loaded rule identifiers into the shared
' oRule. Some functions change nothing themselves and only pass control to the next function in a
' chain when their own test holds. Each change to rc is followed by a history entry: Added when
' the value is replaced and CommittedAdded when text is appended. Other values are pulled from the
' current assembly through GetOtherAssemblyInstructionValue.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region " PartInstructionValue Script Drivers "

  ''' <summary>
  ''' Replaces rc with "No" only when the exterior counts as white; otherwise the incoming rc is
  ''' returned untouched, so a value set by an earlier rule survives.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R76025(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'If Exterior Paint Color is "Exterior painted all same color" and Exterior Color is "White #141" or Exterior Paint Color is "Exterior painted different colors" and Exterior Slab Standard Color is "White #141" then "No"
    Dim v As String = String.Empty
    ' The same oRule object is passed through every function here, so its main properties are
    ' reset before it goes into CSRuleVariableValue below.
    oRule.SetMainProperties(76023, 0, 0, 0, 267, 0)
    ' Both answers in a group must match. For example, paint color "Exterior painted different
    ' colors" with Exterior Color "White #141" but a non-white slab fails both groups, and rc is
    ' left as it came in.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, Nothing, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) = "White #141") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Answer, winProps.QV28_ColorFinish_ExteriorSlabStandardColorAnswer, Nothing, "Color / Finish", "Exterior Slab Standard Color")) = "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, Nothing, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors") Then
      v = "No"
      ' v is only a staging variable; rc is what the caller receives back.
      rc = v
      ' Logged after the assignment, so the history entry records the new value "No".
      AddHistoryLogEntryStandardValueRule(76023, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "No")
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Interior mirror of R76025, using the interior paint, color and slab answers instead of the
  ''' exterior ones.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R76027(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'If Interior Paint Color is "Interior painted all same color" and Interior Color is "White #141" or Interior Paint Color is "Interior painted different colors" and Interior Slab Color is "White #141" then "No"
    Dim v As String = String.Empty
    oRule.SetMainProperties(76026, 0, 0, 0, 267, 0)
    ' The second group puts the paint-color check first. Because AndAlso short-circuits, the slab
    ' color is read only when the interior is painted in different colors.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, Nothing, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV30_ColorFinish_InteriorColorAnswer, Nothing, "Color / Finish", "Interior Color")) = "White #141") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, Nothing, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV31_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.Answer, winProps.QV31_ColorFinish_InteriorSlabColorAnswer, Nothing, "Color / Finish", "Interior Slab Color")) = "White #141") Then
      v = "No"
      rc = v
      AddHistoryLogEntryStandardValueRule(76026, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "No")
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Single-answer rule: only a Paint Color of "White #141" turns rc into "No"; any other answer
  ''' passes rc through.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R76029(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'If Paint Color is "White #141" then "No"
    Dim v As String = String.Empty
    oRule.SetMainProperties(76028, 0, 0, 0, 267, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, Nothing, "Color / Finish", "Paint Color")) = "White #141" Then
      v = "No"
      rc = v
      AddHistoryLogEntryStandardValueRule(76028, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "No")
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Gate with no value or history entry of its own. It hands off to R76033 only when the
  ''' exterior-white test holds, so the interior test there runs only for white exteriors.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R76031(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'If Exterior Color is "White #141" and Exterior Paint Color is "Exterior painted all same color" or Exterior Paint Color is "Exterior painted different colors" and Exterior Slab Standard Color is "White #141" then
    oRule.SetMainProperties(76033, 0, 0, 0, 0, 0)
    ' Same exterior condition as R76025 with the operands in a different order. Here the paint
    ' color is read first in the second group.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) = "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, Nothing, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, Nothing, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV28_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Answer, winProps.QV28_ColorFinish_ExteriorSlabStandardColorAnswer, Nothing, "Color / Finish", "Exterior Slab Standard Color")) = "White #141") Then
      ' Whatever R76033 returns becomes rc. When its interior test fails, the value that arrived
      ' here is returned unchanged.
      rc = GetWindowPartInstructionValue_Case267_R76033(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Reached from R76031 only after the exterior test passed, so along that path a "No" here means
  ''' both the exterior and the interior qualified as white.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R76033(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'If Interior Color is "White #141" and Interior Paint Color is "Interior painted all same color" or Interior Paint Color is "Interior painted different colors" and Interior Slab Color is "White #141" then "No"
    Dim v As String = String.Empty
    oRule.SetMainProperties(76030, 0, 0, 0, 267, 0)
    ' Without parentheses this still groups as (color AndAlso all-same) OrElse (slab AndAlso
    ' different colors), because AndAlso binds tighter than OrElse in Visual Basic.
    If CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV30_ColorFinish_InteriorColorAnswer, Nothing, "Color / Finish", "Interior Color")) = "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, Nothing, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV31_ColorFinish_InteriorSlabColorAnswer", RuleVariableTypes.Answer, winProps.QV31_ColorFinish_InteriorSlabColorAnswer, Nothing, "Color / Finish", "Interior Slab Color")) = "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV29_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV29_ColorFinish_InteriorPaintColorAnswer, Nothing, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
      v = "No"
      rc = v
      ' The logged identifier matches the one just set on oRule, which ties the history entry to
      ' this rule.
      AddHistoryLogEntryStandardValueRule(76030, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "No")
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Chooses the lookup by PartID alone; no rule answers are read, so oRule is neither set nor
  ''' used.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R56213(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'If Part is "Exterior Glass/Nobel Panel Moulding" or Part is "Glass/Nobel Panel Moulding" then
    '	Get Other Assembly Instruction Value
    'If Part is "Interior Glass/Nobel Panel Moulding" then
    '	Get Other Assembly Instruction Value
    Dim v As String = String.Empty

    ' For either of these two part IDs, rc becomes the current assembly's exterior moulding color.
    ' Any earlier rc is discarded, not appended to.
    If PartID = 331 OrElse PartID = 216 Then
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Glass/Nobel Panel Moulding Color")
      rc = v
      ' Logs the lookup name and its two arguments so the history shows where the value came from.
      AddHistoryLogEntryVirtualFunctionRule(50375, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Glass/Nobel Panel Moulding Color"})
    End If

    ' A separate If rather than ElseIf, but a PartID cannot equal 330 and 331 or 216 at once, so
    ' at most one branch runs. Any other PartID returns rc unchanged.
    If PartID = 330 Then
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Glass/Nobel Panel Moulding Color")
      rc = v
      AddHistoryLogEntryVirtualFunctionRule(51949, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Glass/Nobel Panel Moulding Color"})
    End If

    Return rc
  End Function

#End Region

#Region " PartInstructionValue Script Drivers "

  ''' <summary>
  ''' Always builds a two-sided label. For example, exterior lookup "Red" and interior lookup "Tan"
  ''' give "EXT: Red / INT: Tan".
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R75480(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim v As String = String.Empty
    ' The condition is constant, so the block runs on every call and the incoming rc is always
    ' overwritten.
    If True Then
      v = "EXT: "
      ' Assigning instead of appending starts the label fresh, which is why this entry is logged
      ' as Added while the later steps are CommittedAdded.
      rc = v
      AddHistoryLogEntryStandardValueRule(75481, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "EXT: ")
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Glass/Nobel Panel Moulding Color")
      ' The lookup result is appended directly. An empty result leaves "EXT: " followed
      ' immediately by the separator.
      rc &= v
      AddHistoryLogEntryVirtualFunctionRule(75478, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Glass/Nobel Panel Moulding Color"})
      v = " / INT: "
      rc &= v
      ' Each append is logged with the running rc, so the history shows the label growing step by
      ' step.
      AddHistoryLogEntryStandardValueRule(75482, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, " / INT: ")
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Glass/Nobel Panel Moulding Color")
      rc &= v
      ' After this step rc holds the full label, which is then returned.
      AddHistoryLogEntryVirtualFunctionRule(75479, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Glass/Nobel Panel Moulding Color"})
    End If
    Return rc
  End Function

#End Region

#Region " PartInstructionValue Script Drivers "

  ''' <summary>
  ''' Top of a four-level chain (R86874 to R86877). Each level tests one grille-application
  ''' condition and only the last one writes a value, so every level must pass for "No" to be set.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R86874(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' If Item is az Grille Application of Flat or Simulated Divided Lite then
    If gaProps.iGAI = 2 OrElse gaProps.iGAI = 1 Then
      ' For any other iGAI value the chain stops here and rc is returned unchanged.
      rc = GetWindowPartInstructionValue_Case267_R86875(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Second level: continues only when the Paint Grilles answer is exactly "Yes".
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R86875(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' If Paint Grilles is "Yes" then
    oRule.SetMainProperties(86876, 0, 0, 0, 0, 0)
    ' These answers come from gaProps rather than winProps, and the group-name argument is empty.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV32_ga_PaintGrillesAnswer", RuleVariableTypes.Answer, gaProps.QV32_ga_PaintGrillesAnswer, Nothing, "", "Paint Grilles")) = "Yes") Then
      rc = GetWindowPartInstructionValue_Case267_R86876(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Third level: continues only when painting is on one side only. Any other configuration answer
  ''' returns rc unchanged.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R86876(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' If Painted grill configuration is "Painted Exterior Side Only" or Painted grill configuration is "Painted Interior Side Only" then
    oRule.SetMainProperties(86877, 0, 0, 0, 0, 0)
    ' The same answer is read twice, once per accepted value; the OrElse skips the second read
    ' when the first matches.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV33_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV33_ga_PaintedgrillconfigurationAnswer, Nothing, "", "Painted grill configuration")) = "Painted Exterior Side Only") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV33_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Answer, gaProps.QV33_ga_PaintedgrillconfigurationAnswer, Nothing, "", "Painted grill configuration")) = "Painted Interior Side Only") Then
      rc = GetWindowPartInstructionValue_Case267_R86877(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Last level: sets "No" for the three listed painted colors and leaves any other color's rc as
  ''' it came in.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R86877(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' If Painted Color is "A-23 gentek black" or Painted Color is "S-17 Standard Matt Black" or Painted Color is "A-19 gentek commercial brown" then "No"
    Dim v As String = String.Empty
    ' Unlike the earlier levels, this call passes nonzero values in two positions, and the logged
    ' rule identifier matches its first argument.
    oRule.SetMainProperties(86878, 0, 0, 138, 267, 0)
    ' The comparisons are exact string matches, so a color answer that differs in case or spacing
    ' will not match and produces no change.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV34_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV34_ga_PaintedColorAnswer, Nothing, "", "Painted Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV34_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV34_ga_PaintedColorAnswer, Nothing, "", "Painted Color")) = "S-17 Standard Matt Black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV34_ga_PaintedColorAnswer", RuleVariableTypes.Answer, gaProps.QV34_ga_PaintedColorAnswer, Nothing, "", "Painted Color")) = "A-19 gentek commercial brown") Then
      v = "No"
      rc = v
      AddHistoryLogEntryStandardValueRule(86878, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "No")
    End If

    Return rc
  End Function

#End Region

#Region " PartInstructionValue Script Drivers "
  ''' <summary>
  ''' Builds a door-color label from the Dynastie moulding answers of the door and the sidelite. The
  ''' three checks run in order, and the last one can discard what the first two built.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case267_R57300(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    'Page: This is not a Base recipe.

    'If True then
    '		Set str to "EXT: "
    'If Dynastie Moulding Installation is "Exterior Only" or Dynastie Moulding Installation is "Both Sides" or Sidelite Dynastie Moulding Installation Option is "Exterior Only" or Sidelite Dynastie Moulding Installation Option is "Both Sides" then
    '	Get Other Assembly Instruction Value
    'If Dynastie Moulding Installation is "Both Sides" or Sidelite Dynastie Moulding Installation Option is "Both Sides" then
    '	Set str to " / INT: "
    '	Get Other Assembly Instruction Value
    'If Dynastie Moulding Installation is "Interior Only" or Sidelite Dynastie Moulding Installation Option is "Interior Only" then
    '	Set str to "INT: "
    '	Get Other Assembly Instruction Value

    Dim v As String = String.Empty

    If True Then
      ' A base recipe should always get a value (this "if" is required to make this code work the way it is supposed to)
      v = "EXT: "
      ' rc is overwritten here, so whatever value came in never reaches the result. If no later
      ' check matches, the result is just "EXT: ".
      rc = v
      AddHistoryLogEntryStandardValueRule(57294, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "EXT: ")
    End If

    ' Resets oRule before each check group so each group's evaluations use that group's
    ' identifier.
    oRule.SetMainProperties(57293, 0, 0, 0, 267, 0)
    ' Either panel's answer is enough. For example, door "Exterior Only" with sidelite "Interior
    ' Only" still appends the exterior color here.
    If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_DynastieMouldingInstallationAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_DynastieMouldingInstallationAnswer, Nothing, "Door Panel", "Dynastie Moulding Installation")) = "Exterior Only" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_DynastieMouldingInstallationAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_DynastieMouldingInstallationAnswer, Nothing, "Door Panel", "Dynastie Moulding Installation")) = "Both Sides" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer", RuleVariableTypes.Answer, winProps.QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer, Nothing, "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option")) = "Exterior Only" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer", RuleVariableTypes.Answer, winProps.QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer, Nothing, "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option")) = "Both Sides" Then
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
      ' Appended to "EXT: ", giving for example "EXT: " followed by the exterior door color.
      rc &= v
      AddHistoryLogEntryVirtualFunctionRule(57293, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Door Color"})
    End If

    oRule.SetMainProperties(57298, 0, 0, 0, 267, 0)
    ' "Both Sides" also satisfied the previous check, so in this branch the exterior color is
    ' already in rc before the interior part is added.
    If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_DynastieMouldingInstallationAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_DynastieMouldingInstallationAnswer, Nothing, "Door Panel", "Dynastie Moulding Installation")) = "Both Sides" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer", RuleVariableTypes.Answer, winProps.QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer, Nothing, "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option")) = "Both Sides" Then
      ' This separator matches " / INT: " in R75480. Example: door "Both
      ' Sides" gives "EXT: " & exterior color & " / INT: " & interior color.
      v = " / INT: "
      rc &= v
      AddHistoryLogEntryStandardValueRule(57298, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, " / INT: ")
      ' Switched to a new identifier before the lookup so the interior-color step is logged under
      ' its own rule.
      oRule.SetMainProperties(57299, 0, 0, 0, 267, 0)
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Door Color")
      rc &= v
      AddHistoryLogEntryVirtualFunctionRule(57299, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Door Color"})
    End If

    oRule.SetMainProperties(57296, 0, 0, 0, 267, 0)
    ' Runs last and replaces rc outright. With door "Both Sides" and sidelite "Interior Only", the
    ' "EXT: … / INT: …" built above is thrown away and the result becomes "INT: " followed by the
    ' interior color.
    If CSRuleVariableValue(oRule, New RuleVariable("QV35_DoorPanel_DynastieMouldingInstallationAnswer", RuleVariableTypes.Answer, winProps.QV35_DoorPanel_DynastieMouldingInstallationAnswer, Nothing, "Door Panel", "Dynastie Moulding Installation")) = "Interior Only" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer", RuleVariableTypes.Answer, winProps.QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer, Nothing, "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option")) = "Interior Only" Then
      v = "INT: "
      ' Assignment rather than append, which is why this entry is Added while the appends around
      ' it are CommittedAdded.
      rc = v
      AddHistoryLogEntryStandardValueRule(57296, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.StandardValue, "INT: ")
      oRule.SetMainProperties(57297, 0, 0, 0, 267, 0)
      v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Door Color")
      ' Appends the interior color to the fresh "INT: " prefix.
      rc &= v
      AddHistoryLogEntryVirtualFunctionRule(57297, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.CommittedAdded, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Door Color"})
    End If
    ' The result depends on the order of the checks: a later "Interior Only" match always
    ' overrides the earlier exterior or two-sided label.
    Return rc
  End Function
#End Region


End Class
