' Builds part ID strings for window product family 285 by running an ordered series of rule
' blocks. Each block tests the assembly, series, base product type or a questionnaire answer and,
' when its test holds, appends a code to the string rc and logs a history entry with the rule
' number and the string so far. Every method takes rc by value and returns the extended string, so
' each caller must replace its own rc with the callee's result. R84179 can hand off to R84186, and
' R68451 starts from "BV__" and branches by base product type into R68464, which branches by
' assembly into helpers such as R72447. The AcI631Cmo custom condition is cached on winProps
' behind its CFNotSet flag, and the order of the blocks fixes the order of the segments in the
' result.
Imports System.Linq

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region " GetPartID For WNPC285"
  ''' <summary>
  ''' Adds glazing codes to the incoming rc. Four blocks test AssemblyID together with the glazing
  ''' method answer and append MSTEXR, MSTEXL, MSAEXR or MSAEXL. A last block checks the reinforced
  ''' meeting sash answer for the four C3 values and, if one matches, passes rc to R84186. The
  ''' blocks are independent: more than one may append, and if none match, rc comes back unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R84179(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Holds only the code appended by the current block, which is also the value written to the
    ' history entry.
    Dim sTempVal As String = String.Empty

    ' Each block sets the rule number on oRule before its test, and that same number goes to the
    ' history entry below. In VB, AndAlso binds tighter than OrElse, so each multi-line condition
    ' groups into the OR of AND terms shown in the consolidated rule. For example, AssemblyID 130
    ' with "Thermo Exterior Single Interior" satisfies the third term here and appends MSTEXR.
    oRule.SetMainProperties(84180, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 169 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
    ' Consolidated rule:
    '   IF AssemblyID = 169 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OR
    '      AssemblyID = 130 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OR
    '      AssemblyID = 130 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
    If AssemblyID = 169 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse
       (AssemblyID = 130 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse
       (AssemblyID = 130 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
      sTempVal = "MSTEXR"
      ' Appends to rc and does not replace it, so codes from earlier blocks stay in front of this
      ' one.
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(84180, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "MSTEXR")
    End If

    ' Mirrors the previous block for assemblies 175 and 173 and appends MSTEXL instead. AssemblyID
    ' 175 needs "Thermo Exterior & Interior"; 173 accepts either thermo answer.
    oRule.SetMainProperties(84181, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
    ' Consolidated rule:
    '   IF AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OR
    '      AssemblyID = 173 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OR
    '      AssemblyID = 173 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
    If AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse
       (AssemblyID = 173 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")) OrElse
       (AssemblyID = 173 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
      sTempVal = "MSTEXL"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(84181, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "MSTEXL")
    End If

    ' For AssemblyID 169, "Thermo Exterior Single Interior" lands here and appends MSAEXR, not
    ' MSTEXR, because the first block accepts that answer only for 130.
    oRule.SetMainProperties(84182, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 169 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior"
    ' Consolidated rule:
    '   IF AssemblyID = 169 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OR
    '      AssemblyID = 169 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" OR
    '      AssemblyID = 130 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior"
    If AssemblyID = 169 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse
       (AssemblyID = 169 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) OrElse
       (AssemblyID = 130 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
      sTempVal = "MSAEXR"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(84182, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "MSAEXR")
    End If

    ' For AssemblyID 175, the glazing answer must be one of the two listed values and the sash
    ' answer must be "No Reinforcement" or "Reinforced Meeting Sash". AssemblyID 173 needs only
    ' "Single Exterior & Interior". A 175 window whose sash answer is a C3 value therefore fails
    ' here and can only gain a code through the next block.
    oRule.SetMainProperties(84183, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AND InList(QV19_Hardware_ReinforcedMeetingSashAnswer, "No Reinforcement", "Reinforced Meeting Sash")
    ' Consolidated rule:
    '   IF AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AND QV19_Hardware_ReinforcedMeetingSashAnswer = "No Reinforcement" OR
    '      AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AND QV19_Hardware_ReinforcedMeetingSashAnswer = "Reinforced Meeting Sash" OR
    '      AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AND QV19_Hardware_ReinforcedMeetingSashAnswer = "No Reinforcement" OR
    '      AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AND QV19_Hardware_ReinforcedMeetingSashAnswer = "Reinforced Meeting Sash" OR
    '      AssemblyID = 173 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior"
    If AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement") OrElse
       (AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse
       (AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "No Reinforcement")) OrElse
       (AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "Reinforced Meeting Sash")) OrElse
       (AssemblyID = 173 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior")) Then
      sTempVal = "MSAEXL"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(84183, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "MSAEXL")
    End If

    ' Unlike the earlier blocks, this one passes 0 instead of 285 to SetMainProperties, and it
    ' does not test AssemblyID. Any sash answer from "MSA VR-C3-0" through "MSA VR-C3-3" sends rc
    ' to R84186.
    oRule.SetMainProperties(84186, 0, 0, 0, 0, 0)
    ' Existing rule:
    '   IF InList(QV19_Hardware_ReinforcedMeetingSashAnswer, "MSA VR-C3-0", "MSA VR-C3-1", "MSA VR-C3-2", "MSA VR-C3-3")
    ' Consolidated rule:
    '   IF InList(QV19_Hardware_ReinforcedMeetingSashAnswer, "MSA VR-C3-0", "MSA VR-C3-1", "MSA VR-C3-2", "MSA VR-C3-3")
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-0" OrElse
       CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-1" OrElse
       CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-2" OrElse
       CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Value, winProps.QV19_Hardware_ReinforcedMeetingSashAnswer, RuleSections.General, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3" Then
      ' Example: AssemblyID 175, "Single Exterior & Interior" and "MSA VR-C3-1" fail the 84183
      ' block but pass this one, and R84186 appends "MSAC3L-INT".
      rc = GetWindowPartIDValue_Case285_R84186(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns the original rc plus any codes appended above, in block order.
    Return rc
  End Function

  ''' <summary>
  ''' Appends "MSAC3L-INT" only for AssemblyID 175 with either the single or the
  ''' thermo-exterior-single-interior glazing answer. The caller has already checked for a C3 sash
  ''' answer, so this method adds the assembly and glazing test on top.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R84186(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sTempVal As String = String.Empty

    oRule.SetMainProperties(84187, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior"
    ' Consolidated rule:
    '   IF AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OR
    '      AssemblyID = 175 AND QV18_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
    If AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse
       (AssemblyID = 175 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV18_Glass_GlazingMethodAnswer", RuleVariableTypes.Value, winProps.QV18_Glass_GlazingMethodAnswer, RuleSections.General, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")) Then
      sTempVal = "MSAC3L-INT"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(84187, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "MSAC3L-INT")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Starts the part ID from scratch with "BV__" and then adds a color segment. Series 19 and 24
  ''' get the fixed "W"; every other series gets a code looked up from the base color answer. The
  ''' method then hands rc to the helper for the base product type. A type other than StockVinyl,
  ''' Vinyl, Wood or StockWood adds no further segment.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R68451(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sTempVal As String = String.Empty
    ' Receives the resolved base color answer before it is passed to the lookup.
    Dim sTemp As String = ""

    ' Runs unconditionally. It assigns and does not append, so whatever rc held on entry is
    ' discarded, and the history action is Assign to match.
    If True Then
      sTempVal = "BV__"
      rc = sTempVal
      AddHistoryLogEntryStandardValueRule(68450, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Part, "BV__")
    End If

    oRule.SetMainProperties(68454, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF iSeriesID <> 19 AND iSeriesID <> 24
    ' Consolidated rule:
    '   IF iSeriesID <> 19 AND iSeriesID <> 24
    If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
      ' Records lookup table 386 and sub table 450 on the rule. The same "450" is passed as the
      ' last argument to LookupAttribute below.
      oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
      Dim rvQV2_BaseColor_BaseColorAnswer As New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")
      ' Lookup table 386, sub table 450: Slider PVC Base Color Code
      sTemp = CSRuleVariableValue(oRule, rvQV2_BaseColor_BaseColorAnswer)
      ' Looks up the base color answer through the VSAPKLibrary data access; Me must be that type
      ' at run time, or the DirectCast throws. The code returned is appended as it comes, with
      ' nothing checking it first.
      sTempVal = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sTemp, "", "", "450")
      rc = rc & sTempVal
      AddHistoryLogEntryLookupTableRule(68454, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "Slider PVC Base Color Code")
    End If

    ' This test is the exact complement of the one above, so every window gets either the
    ' looked-up color code or "W", never both.
    If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
      sTempVal = "W"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(90145, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "W")
    End If

    ' Both stock vinyl and vinyl take the R68464 path. Because the product type tests that follow
    ' are separate Ifs on distinct values, at most one branch runs.
    If winProps.iBasePType = ProductTypes.StockVinyl OrElse winProps.iBasePType = ProductTypes.Vinyl Then
      rc = GetWindowPartIDValue_Case285_R68464(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.iBasePType = ProductTypes.Wood Then
      rc = GetWindowPartIDValue_Case285_R68497(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.iBasePType = ProductTypes.StockWood Then
      rc = GetWindowPartIDValue_Case285_R68546(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Adds the vinyl segments in this fixed order: an assembly-specific piece, "S" or "H" for the
  ''' series, "M" or "F" for AcI631Cmo, a custom value, "R" and/or "L" for the operating panel, the
  ''' series 23/24 piece, and finally "-L/S". Example: series 5, StockVinyl, AssemblyID 132 gives
  ''' "PWP" + "S" + "M" or "F" + the custom value, and no panel codes, since every term of the R, L
  ''' and -L/S tests fails for 132 with StockVinyl.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R68464(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sTempVal As String = String.Empty


    ' The assembly tests are separate Ifs on distinct values, so at most one of the three helpers
    ' runs. Any other AssemblyID skips this piece.
    If AssemblyID = 132 Then
      rc = GetWindowPartIDValue_Case285_R72447(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    If AssemblyID = 130 Then
      rc = GetWindowPartIDValue_Case285_R68465(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    If AssemblyID = 131 Then
      rc = GetWindowPartIDValue_Case285_R68466(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' These two tests are complements, so exactly one of "S" or "H" is appended. Series 19 and 24
    ' get "H", matching the "W" they received in place of a color code.
    If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
      sTempVal = "S"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(68457, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "S")
    End If
    If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
      sTempVal = "H"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(68458, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "H")
    End If
    ' Lazy cache: the custom condition is computed only while CFNotSet_AcI631Cmo is True, stored
    ' in CF_AcI631Cmo, and the flag is then cleared so later checks on the same winProps reuse the
    ' stored value.
    If winProps.CFNotSet_AcI631Cmo Then
      winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI631Cmo = False
    End If
    ' Because the "M" test and the "F" test below read the same cached value, exactly one of the
    ' two is appended.
    If winProps.CF_AcI631Cmo Then
      sTempVal = "M"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(68459, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "M")
    End If
    ' The block above always clears the flag, so this check finds it False and the cached value
    ' stays in use.
    If winProps.CFNotSet_AcI631Cmo Then
      winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI631Cmo = False
    End If
    If Not winProps.CF_AcI631Cmo Then
      sTempVal = "F"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(68460, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "F")
    End If

    ' Always runs and appends whatever the custom value GETCURRENTAINST804 returns for these
    ' attributes. The history entry records the function name, not the returned text.
    If True Then
      sTempVal = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
      rc &= sTempVal
      AddHistoryLogEntryCustomFunctionRule(68461, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "GETCURRENTAINST804")
    End If

    ' Any one of the terms is enough to append "R". The term winProps.iBasePType =
    ' ProductTypes.Vinyl needs nothing else, so every Vinyl window reaching this method gets "R";
    ' StockVinyl windows have to match a panel term. AssemblyID 131 in series 2 or 23 needs both
    ' the right panel answer and the "Lift & Slide Handle" lock.
    oRule.SetMainProperties(86370, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 130 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)"
    ' Consolidated rule:
    '   IF AssemblyID = 130 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" OR
    '      iSeriesID = 19 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" OR
    '      iSeriesID = 24 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" OR
    '      AssemblyID = 131 AND iSeriesID = 19 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" OR
    '      AssemblyID = 131 AND iSeriesID = 24 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" OR
    '      iBasePType = "27" OR
    '      AssemblyID = 131 AND iSeriesID = 2 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" AND QV6_Hardware_LockTypeAnswer = "Lift & Slide Handle" OR
    '      AssemblyID = 131 AND iSeriesID = 23 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" AND QV6_Hardware_LockTypeAnswer = "Lift & Slide Handle"
    If AssemblyID = 130 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse
       (winProps.iSeriesID = 19 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")) OrElse
       (winProps.iSeriesID = 24 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")) OrElse
       (AssemblyID = 131 AndAlso winProps.iSeriesID = 19 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")) OrElse
       (AssemblyID = 131 AndAlso winProps.iSeriesID = 24 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")) OrElse
       (winProps.iBasePType = ProductTypes.Vinyl) OrElse
       (AssemblyID = 131 AndAlso winProps.iSeriesID = 2 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Value, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.General, "Hardware", "Lock Type")) = "Lift & Slide Handle")) OrElse
       (AssemblyID = 131 AndAlso winProps.iSeriesID = 23 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Value, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.General, "Hardware", "Lock Type")) = "Lift & Slide Handle")) Then
      sTempVal = "R"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(86370, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "R")
    End If

    ' Evaluated independently of the "R" block, so a window can receive both "R" and "L" when each
    ' test holds.
    oRule.SetMainProperties(68473, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 130 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)"
    ' Consolidated rule:
    '   IF AssemblyID = 130 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)"
    If AssemblyID = 130 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") Then
      sTempVal = "L"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(68473, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "L")
    End If

    ' Series 23 and 24 get an extra segment from R89823 here, after the panel codes and before
    ' "-L/S".
    If winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
      rc = GetWindowPartIDValue_Case285_R89823(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Needs AssemblyID 130, the left panel answer, the lift and slide lock and a True AcI631Cmo.
    ' Because "-L/S" is the last code appended, it always ends the vinyl part ID when present.
    oRule.SetMainProperties(86366, 0, 0, 285, 0, 0)
    ' Existing rule:
    '   IF AssemblyID = 130 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" AND QV6_Hardware_LockTypeAnswer = "Lift & Slide Handle" AND AcI631Cmo = TRUE
    ' Consolidated rule:
    '   IF AssemblyID = 130 AND QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" AND QV6_Hardware_LockTypeAnswer = "Lift & Slide Handle" AND AcI631Cmo = TRUE
    If AssemblyID = 130 AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Value, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.General, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") AndAlso
       (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Value, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.General, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
      ' By this point the flag was already cleared near the top of the method, so the stored
      ' AcI631Cmo result is reused rather than computed again.
      If winProps.CFNotSet_AcI631Cmo Then
        winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI631Cmo = False
      End If
      If winProps.CF_AcI631Cmo Then
        sTempVal = "-L/S"
        rc &= sTempVal
        AddHistoryLogEntryStandardValueRule(86366, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "-L/S")
      End If
    End If

    ' The caller R68451 stores this result in its own rc, so the vinyl segments follow "BV__" and
    ' the color segment.
    Return rc
  End Function

  ''' <summary>
  ''' Appends the fixed code "PWP". R68464 calls it only for AssemblyID 132, so that assembly's part
  ''' ID carries "PWP" just before the "S" or "H" series letter.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R72447(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sTempVal As String = String.Empty

    If True Then
      sTempVal = "PWP"
      rc &= sTempVal
      AddHistoryLogEntryStandardValueRule(72446, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "PWP")
    End If

    ' Always returns rc with "PWP" appended; nothing here can leave rc unchanged.
    Return rc
  End Function

#End Region  'GetPartID For WNPC285

End Class
