' Picks a short instruction code for a window by running bill-of-materials rules in a fixed order
' and returning the value set by the last rule that matches. Each rule block registers its rule
' number on a shared BOMRule with SetMainProperties. It then tests dropdown answers through
' CSRuleVariableValue and custom conditions from winProps. Each custom condition is computed at
' most once per winProps object, behind a CFNotSet flag, and later blocks reuse the cached result.
' The case 711 methods form a decision tree: each level tests one answer and either sets a code
' and writes a history entry, or passes the running value down to a deeper routine.
Imports WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Runs seven rule blocks in order, and each one that matches overwrites rc, so the last match
  ''' wins. With "Magnetic Weatherstrip" and AcI674Cas false, rule 57562 sets "10" and rules 57566
  ''' and 57567 fail, giving "10". With the double action answer and AcI674Cas true, "13" replaces
  ''' any "06" to "09" set earlier. If no block matches, the incoming rc is returned unchanged, and
  ''' because rc is ByVal, the caller sees the result only through the return value.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case673_R57563(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
ByVal winProps As WindowInfo_WNAIV673, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

    ' Staging variable for the code a block assigns; rc is what is actually returned.
    Dim returnString As String = String.Empty
    ' Reassigned at the start of every rule block, so one block's result never carries into the
    ' next.
    Dim withinif As Boolean

    ' Registers the rule number on the shared oRule before its variables are evaluated, presumably
    ' so CSRuleVariableValue can attribute the lookup to that rule.
    oRule.SetMainProperties(57568, 0, 673, 0, 0, 0)
    ' The first alternative requires the double action weatherstrip answer plus both AcI532Cstkw
    ' and AcI532Cwhng. Each later test runs only while withinif is still True, so a failed answer
    ' skips both condition lookups.
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
    If withinif = True Then
      ' Lazy cache: CustomCondition runs only while the NotSet flag is True, and the flag is then
      ' cleared. Any later block that needs AcI532Cstkw reads the stored value without recomputing
      ' it.
      If winProps.CFNotSet_AcI532Cstkw = True Then winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cstkw = False
      withinif = winProps.CF_AcI532Cstkw
    End If
    If withinif = True Then
      If winProps.CFNotSet_AcI532Cwhng = True Then winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwhng = False
      withinif = winProps.CF_AcI532Cwhng
    End If
    ' Tried only if the first alternative failed, which makes the block an OR of three
    ' answer-plus-two-conditions groups. Here the group is AcI532Chngw with AcI532Cwfx.
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Chngw = True Then winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Chngw = False
        withinif = winProps.CF_AcI532Chngw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwfx = True Then winProps.CF_AcI532Cwfx = CustomCondition("AcI532Cwfx", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwfx = False
        withinif = winProps.CF_AcI532Cwfx
      End If
    End If
    ' Third alternative for "06": AcI532Cstkw with AcI532Cwfx. A success in an earlier group skips
    ' this one, so its condition lookups may never happen.
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cstkw = True Then winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cstkw = False
        withinif = winProps.CF_AcI532Cstkw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwfx = True Then winProps.CF_AcI532Cwfx = CustomCondition("AcI532Cwfx", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwfx = False
        withinif = winProps.CF_AcI532Cwfx
      End If
    End If
    ' Sets "06" and logs the insertion under rule 57568, using -1 for the two numeric slots that
    ' no value here fills.
    If withinif = True Then
      returnString = "06"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57568, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "06")
    End If


    ' Rule 57569 ("07") repeats the three-group pattern with the pairs Cfxw/Cwhng, Cfxw/Cwstk and
    ' Chngw/Cwstk, all under the double action answer.
    oRule.SetMainProperties(57569, 0, 673, 0, 0, 0)
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
    If withinif = True Then
      If winProps.CFNotSet_AcI532Cfxw = True Then winProps.CF_AcI532Cfxw = CustomCondition("AcI532Cfxw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cfxw = False
      withinif = winProps.CF_AcI532Cfxw
    End If
    If withinif = True Then
      If winProps.CFNotSet_AcI532Cwhng = True Then winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwhng = False
      withinif = winProps.CF_AcI532Cwhng
    End If
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cfxw = True Then winProps.CF_AcI532Cfxw = CustomCondition("AcI532Cfxw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cfxw = False
        withinif = winProps.CF_AcI532Cfxw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwstk = True Then winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwstk = False
        withinif = winProps.CF_AcI532Cwstk
      End If
    End If
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Chngw = True Then winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Chngw = False
        withinif = winProps.CF_AcI532Chngw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwstk = True Then winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwstk = False
        withinif = winProps.CF_AcI532Cwstk
      End If
    End If
    If withinif = True Then
      ' Overwrites any "06" set above, because this rule runs later.
      returnString = "07"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57569, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "07")
    End If


    ' Rule 57560 ("08") pairs AcI532Cwds with each of Chngw, Cstkw and Cfxw in turn, so Cwds is
    ' the common requirement of all three groups.
    oRule.SetMainProperties(57560, 0, 673, 0, 0, 0)
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
    If withinif = True Then
      If winProps.CFNotSet_AcI532Chngw = True Then winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Chngw = False
      withinif = winProps.CF_AcI532Chngw
    End If
    If withinif = True Then
      If winProps.CFNotSet_AcI532Cwds = True Then winProps.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwds = False
      withinif = winProps.CF_AcI532Cwds
    End If
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cstkw = True Then winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cstkw = False
        withinif = winProps.CF_AcI532Cstkw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwds = True Then winProps.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwds = False
        withinif = winProps.CF_AcI532Cwds
      End If
    End If
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cfxw = True Then winProps.CF_AcI532Cfxw = CustomCondition("AcI532Cfxw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cfxw = False
        withinif = winProps.CF_AcI532Cfxw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwds = True Then winProps.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwds = False
        withinif = winProps.CF_AcI532Cwds
      End If
    End If
    If withinif = True Then
      returnString = "08"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57560, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "08")
    End If


    ' Rule 57561 ("09") pairs AcI532Cdsw with Cwstk, Cwhng and Cwfx. The conditions cached in
    ' earlier blocks are reused here rather than recomputed.
    oRule.SetMainProperties(57561, 0, 673, 0, 0, 0)
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
    If withinif = True Then
      If winProps.CFNotSet_AcI532Cdsw = True Then winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cdsw = False
      withinif = winProps.CF_AcI532Cdsw
    End If
    If withinif = True Then
      If winProps.CFNotSet_AcI532Cwstk = True Then winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwstk = False
      withinif = winProps.CF_AcI532Cwstk
    End If
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cdsw = True Then winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cdsw = False
        withinif = winProps.CF_AcI532Cdsw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwhng = True Then winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwhng = False
        withinif = winProps.CF_AcI532Cwhng
      End If
    End If
    If withinif = False Then
      withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cdsw = True Then winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cdsw = False
        withinif = winProps.CF_AcI532Cdsw
      End If
      If withinif = True Then
        If winProps.CFNotSet_AcI532Cwfx = True Then winProps.CF_AcI532Cwfx = CustomCondition("AcI532Cwfx", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI532Cwfx = False
        withinif = winProps.CF_AcI532Cwfx
      End If
    End If
    If withinif = True Then
      returnString = "09"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57561, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "09")
    End If


    ' Rule 57562 ("10") differs from the blocks above: it needs the magnetic weatherstrip answer
    ' and a single condition, tested negated.
    oRule.SetMainProperties(57562, 0, 673, 0, 0, 0)
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
    If withinif = True Then
      If winProps.CFNotSet_AcI674Cas = True Then winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI674Cas = False
      ' The negation is applied to the cached value, so the AcI674Cas lookup itself is shared with
      ' rules 57566 and 57567 below.
      withinif = Not winProps.CF_AcI674Cas
    End If
    If withinif = True Then
      returnString = "10"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57562, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "10")
    End If


    ' Rule 57566 ("13"): double action answer with AcI674Cas true. When that answer is chosen,
    ' this can override any of "06" through "09".
    oRule.SetMainProperties(57566, 0, 673, 0, 0, 0)
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
    If withinif = True Then
      If winProps.CFNotSet_AcI674Cas = True Then winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI674Cas = False
      withinif = winProps.CF_AcI674Cas
    End If
    If withinif = True Then
      returnString = "13"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57566, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "13")
    End If


    ' Rule 57567 ("14"): magnetic answer with AcI674Cas true. With the same dropdown answer and
    ' cached condition, this block and rule 57562 cannot both match.
    oRule.SetMainProperties(57567, 0, 673, 0, 0, 0)
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.SECTION_CHANGEORDER, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
    If withinif = True Then
      If winProps.CFNotSet_AcI674Cas = True Then winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI674Cas = False
      withinif = winProps.CF_AcI674Cas
    End If
    If withinif = True Then
      returnString = "14"
      rc = returnString
      AddHistoryLogEntryStandardValueRule(57567, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "14")
    End If


    ' Either the last code that matched or the value the caller passed in.
    Return rc
  End Function


  ''' <summary>
  ''' Entry point for instruction case 711. It builds the rule context and per-window lookup cache
  ''' from SourceWindow, then branches on the mulling construction method answer. Each branch is one
  ''' of two opposite comparisons against "Box to Box - Modular". If neither branch assigns a value,
  ''' the empty string is returned.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case711(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    Dim returnString As String = String.Empty
    Dim _Window As AWindow
    Dim _Wrapping As MIREVELWrapping
    Dim _GrilleApp As AGrilleApp

    ' The parent wrapping and grille app are taken from the window so the rule context can carry
    ' all three objects to the lookups.
    _Window = SourceWindow
    _Wrapping = Nothing
    _GrilleApp = Nothing


    _Wrapping = _Window.ParentWrapping

    _GrilleApp = _Window.Grilleapp


    ' A single BOMRule is shared by every rule evaluated for this window. SetMainProperties is
    ' called before each test to switch its rule number, so the call order matters.
    Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()

    oRule.Window = _Window
    oRule.Wrapping = _Wrapping
    oRule.GrilleApp = _GrilleApp

    ' Holds the literal code of a matched rule before it is copied into returnString.
    Dim jumpLabel As String = String.Empty

    'Window Rule Lookup Attributes
    Dim winProps As WindowInfo_WNAIV711 = New WindowInfo_WNAIV711(_Window)

    Dim withinif As Boolean
    ' A new winProps is created here, so the custom condition cache lives only for this one call
    ' and everything it delegates to. oAttributes is the input to each CustomCondition evaluation.
    Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    'Rule 61729
    oRule.SetMainProperties(61729, 0, 0, 0, 0, 0)
    ' Rule 61729 applies to every construction method except "Box to Box - Modular", and passes
    ' the whole sidelite decision to the nested routines.
    withinif = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")
    If withinif = True Then
      ' The current returnString (empty at this point) is passed in as rc, and the routine returns
      ' either it or a code chosen further down.
      returnString = GetWindowInstructionValue_Case711_R61729(AssemblyID, _
                                        InstructionID, _
                                        returnString, _
                                       oRule, _
                                       winProps, _
                                       oAttributes)
    End If
    'Rule 61728
    oRule.SetMainProperties(61728, 0, 711, 0, 0, 0)
    ' Rule 61728 checks the opposite comparison, so for a modular box-to-box unit the code is set
    ' directly to "F" with no sidelite rules run.
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
    If withinif = True Then
      jumpLabel = "F"
      returnString = jumpLabel
      AddHistoryLogEntryStandardValueRule(61728, returnString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "F")
    End If


    ' An empty string means no rule in the tree assigned a code.
    Return returnString

  End Function


  ''' <summary>
  ''' Splits on the direct set sidelite options answer. A value outside the five listed options goes
  ''' to the 61732 branch, and a value equal to one of them goes to the 61734 branch. The two tests
  ''' are exact opposites of the same comparisons, so at most one branch changes rc.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case711_R61729(ByVal AssemblyID As Integer, _
                                                ByVal InstructionID As Integer, _
                                                ByVal rc As String, _
                                                ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                ByVal winProps As WindowInfo_WNAIV711, _
                                                ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

    Dim withinif As Boolean

    'Start Question ID == 61732 == does Unit Type - Direct Set Sidelite Options Answer not equal 1/2 Lite,3/4 Lite,53,64,Other ==
    oRule.SetMainProperties(61732, 0, 0, 0, 0, 0)
    ' AndAlso stops at the first match. For "3/4 Lite", for example, the check against "1/2 Lite"
    ' passes, the "3/4 Lite" check fails, and the remaining comparisons are skipped.
    withinif = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite") _
    AndAlso _
      Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite") _
    AndAlso _
      Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "53") _
    AndAlso _
      Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "64") _
    AndAlso _
      Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "Other")

    ' rc is replaced only by what the deeper routine returns, and that routine may hand back the
    ' same value unchanged.
    If withinif = True Then
      rc = GetWindowInstructionValue_Case711_R61732(AssemblyID, _
                                                    InstructionID, _
                                                    rc, _
                                                   oRule, _
                                                   winProps, _
                                                   oAttributes)
    End If

    'Start Question ID == 61734 == does Unit Type - Direct Set Sidelite Options Answer == 1/2 Lite,3/4 Lite,53,64,Other ==
    oRule.SetMainProperties(61734, 0, 0, 0, 0, 0)
    ' OrElse stops at the first option that matches, so "1/2 Lite" needs one lookup and "Other"
    ' needs all five.
    withinif = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite" _
  OrElse _
      CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite" _
  OrElse _
      CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "53" _
  OrElse _
      CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "64" _
  OrElse _
      CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.STRINGDROPDOWNLOOKUP, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.SECTION_CHANGEORDER, "Unit Type", "Direct Set Sidelite Options")) = "Other"

    If withinif = True Then
      ' Like the 61732 branch, this passes rc down and takes back whatever value is returned.
      rc = GetWindowInstructionValue_Case711_R61734(AssemblyID, _
                                                    InstructionID, _
                                                    rc, _
                                                   oRule, _
                                                   winProps, _
                                                   oAttributes)
    End If

    ' The value after at most one of the two sidelite branches has run.
    Return rc
  End Function

  ''' <summary>
  ''' Branches on the IsSideliteCutSlab custom condition. When it is true, the final code comes from
  ''' the assembly and left-sidelite check in GetWindowInstructionValue_Case711_R62134. When it is
  ''' false, the code is set directly to "F".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case711_R61732(ByVal AssemblyID As Integer, _
                                          ByVal InstructionID As Integer, _
                                          ByVal rc As String, _
                                          ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                          ByVal winProps As WindowInfo_WNAIV711, _
                                          ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

    Dim jumpLabel As String = String.Empty
    Dim withinif As Boolean
    'Start CusIf 'IsSideliteCutSlab'
    If winProps.CFNotSet_IsSideliteCutSlab = True Then winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsSideliteCutSlab = False
    ' The first read fills the cache, and the negated test below reuses it, so exactly one of the
    ' two branches applies.
    withinif = winProps.CF_IsSideliteCutSlab
    'End CusIf.
    If withinif = True Then
      ' The cut-slab path has no fixed code here; R62134 may return "S", "F" or the unchanged rc.
      rc = GetWindowInstructionValue_Case711_R62134(AssemblyID, _
                                                InstructionID, _
                                                rc, _
                                                oRule, _
                                                winProps, _
                                                oAttributes)
    End If

    'Start CusIf 'IsSideliteCutSlab'
    If winProps.CFNotSet_IsSideliteCutSlab = True Then winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsSideliteCutSlab = False
    ' The complement of the test above, evaluated from the same cached value.
    withinif = Not winProps.CF_IsSideliteCutSlab
    'End CusIf.
    If withinif = True Then
      jumpLabel = "F"
      rc = jumpLabel
      ' Logged under rule 62135, which is not the rule number last registered on oRule.
      AddHistoryLogEntryStandardValueRule(62135, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "F")
    End If

    Return rc

  End Function

  ''' <summary>
  ''' Chooses between "S" and "F". "S" requires assembly 29 and HasCustomLeftSidelite true; any
  ''' other combination gives "F". The second test is the logical complement of the first, so one of
  ''' the two codes is always assigned.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case711_R62134(ByVal AssemblyID As Integer, _
                                          ByVal InstructionID As Integer, _
                                          ByVal rc As String, _
                                          ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                          ByVal winProps As WindowInfo_WNAIV711, _
                                          ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

    Dim jumpLabel As String = String.Empty
    Dim withinif As Boolean
    'Start Question ID == 61733 ==
    withinif = AssemblyID = 29
    'Start CusIf 'HasCustomLeftSidelite'
    If withinif = True Then
      ' Only evaluated for assembly 29, so for other assemblies the condition is first computed by
      ' the second test below.
      If winProps.CFNotSet_HasCustomLeftSidelite = True Then winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_HasCustomLeftSidelite = False
      withinif = winProps.CF_HasCustomLeftSidelite
    End If
    'End CusIf.
    If withinif = True Then
      ' Rule 61733 match: assembly 29 with a custom left sidelite.
      jumpLabel = "S"
      rc = jumpLabel
      AddHistoryLogEntryStandardValueRule(61733, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "S")
    End If

    'Start CusIf 'HasCustomLeftSidelite'
    If winProps.CFNotSet_HasCustomLeftSidelite = True Then winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_HasCustomLeftSidelite = False
    ' Expresses "not (assembly 29 and custom left sidelite)" as "not custom, or else not assembly
    ' 29". For assembly 30 with the condition true, withinif becomes False here, the fallback Not
    ' (30 = 29) makes it True, and the result is "F".
    withinif = Not winProps.CF_HasCustomLeftSidelite
    If withinif = False Then
      withinif = Not (AssemblyID = 29)
    End If
    'End CusIf.
    If withinif = True Then
      jumpLabel = "F"
      rc = jumpLabel
      ' Overwrites nothing when the "S" branch ran, because the two tests cannot both be True.
      AddHistoryLogEntryStandardValueRule(61727, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inserted, BomHistoryTargets.Item, "F")
    End If

    ' Always "S" or "F" after the two complementary tests above.
    Return rc
  End Function


End Class
