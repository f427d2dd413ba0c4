' Computes the string values of several bill-of-materials instructions for a window, one private
' function per instruction case. Each function follows the same path: it takes the source window,
' assembly ID and instruction ID, and builds a BOMRule or a BOMLookupRoutineAttributes from them.
' It then runs a fixed series of guarded steps that fill or extend returnValue. The guards test
' the product type, the assembly ID or ShortDescriptionIDList. The values come from lookup tables,
' from other instructions of the current assembly or from question answers, and each step that
' runs writes a history log entry.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue"

#Region "Case 606"

  ''' <summary>
  ''' Returns a lookup-table attribute chosen by the window's product type. Either the
  ''' Quebec_Sidelite branch or the other branch runs, never both, so the result comes from exactly
  ''' one lookup table.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case606(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 5 +++
    ' I9696 : Check Rule 48550 if true then Rule 48549
    ' Noble Panel #4 Height - Door

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ' The rule carries the window, its parent wrapping and its grille app, so that
    ' CSRuleVariableValue evaluates its variable in the context of this window.
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherLookup As String
    Dim newValue As String
    OtherLookup = String.Empty
    newValue = ""
    Dim OK As Boolean
    ' Wraps the window to expose the product type and the question-answer values that the two
    ' branches read.
    Dim iV606 As New WindowInfo_WNAIV606(w)

    ' The main properties are set before the guard, so the rule ID 48549 is already in place when
    ' the door branch evaluates its variable.
    Rule.SetMainProperties(48549, 0, 606, 0, 0, 0)
    ' This guard and the one for rule 48550 are exact opposites on iPType, so exactly one branch
    ' assigns returnValue.
    OK = iV606.iPType <> ProductTypes.Quebec_Sidelite
    If OK Then
      Rule.SetLookupProperties(321, 368, "Noble Panel #4 Height - Door")
      ' Resolves the door-panel question variable through the configured rule. The result is the
      ' key for the attribute lookup that follows.
      newValue = CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.QuestionVariable, iV606.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel"))
      ' The table argument "368" matches the second value given to SetLookupProperties just above,
      ' so if one is changed the other must change too. DirectCast throws an InvalidCastException
      ' if this instance is not a VSAPKLibrary.
      OtherLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(newValue, String.Empty, String.Empty, "368")
      returnValue = OtherLookup
      ' Records the lookup result under rule 48549 with the Create_WO_Op action, because this step
      ' sets the value rather than appending to it.
      AddHistoryLogEntryLookupTableRule(48549, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Create_WO_Op,
                                        BomHistoryTargets.CurrentValue, "Noble Panel #4 Height - Door")
    End If

    ' The same BOMRule object is reconfigured for rule 48550, so the door lookup properties set
    ' above are overwritten only when this branch runs.
    Rule.SetMainProperties(48550, 0, 606, 0, 0, 0)
    OK = iV606.iPType = ProductTypes.Quebec_Sidelite
    If OK Then
      Rule.SetLookupProperties(329, 376, "Noble Panel #4 Height - Sidelite")
      newValue = CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer",
                                                                RuleVariableTypes.QuestionVariable,
                                                                iV606.QV4_SidelitePanel_SideliteExecutivePanelAnswer,
                                                                RuleSections.DoorPanel, "Sidelite Panel",
                                                                "Sidelite Executive Panel"))
      ' The table argument "376" pairs with the second SetLookupProperties value, just as "368"
      ' does in the door branch.
      OtherLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(newValue, String.Empty, String.Empty, "376")
      returnValue = OtherLookup
      AddHistoryLogEntryLookupTableRule(48550, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Create_WO_Op,
                                        BomHistoryTargets.CurrentValue, "Noble Panel #4 Height - Sidelite")
    End If

    ' Because the two guards cover every product type between them, the value returned is always
    ' one of the two lookup results. It can still be empty if LookupAttribute returns an empty
    ' string.
    Return returnValue

  End Function
#End Region

#Region "Case 610"

  ''' <summary>
  ''' Reads the current assembly's "Noble Panel #4 Height" instruction value and adds 2 to it. If
  ''' that value is not numeric it is returned unchanged, and if it is empty a formatted error text
  ''' is returned.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case610(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 4 +++
    ' I9685 : 48548 + 741 (Noble Panel #4 Height) + 2
    ' Noble Panel #4 Height

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherInstructionValue As String = String.Empty
    ' Assigning Nothing to a Single gives it the default value 0.
    Dim WorkingAreaFunctionValue1 As Single = Nothing
    Dim WorkingAreaFunctionValue2 As Single = Nothing
    ' Bundles the window and the assembly ID, so GetOtherAssemblyInstructionValue can find the
    ' named instruction in the current assembly.
    Dim LookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    Dim OK As Boolean
    ' The guard is fixed to True, so both steps always run.
    OK = True
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #4 Height")
      ' The value read from the other instruction becomes the running result, and the standard
      ' value below is added to it.
      returnValue = OtherInstructionValue
      ' Logs the fetched value under rule 48548 before the addition changes it.
      AddHistoryLogEntryVirtualFunctionRule(48548, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #4 Height"})
      ' StandardValue
      OtherInstructionValue = "2"
      ' The If tests FormatAsSingle's Boolean result, and the sum then uses
      ' WorkingAreaFunctionValue1, which the call fills. For example, "40.25" parses to 40.25,
      ' 40.25 + 2 = 42.25, and SingleToString(42.25) becomes the result.
      If FormatAsSingle(returnValue, WorkingAreaFunctionValue1) Then
        If FormatAsSingle(OtherInstructionValue, WorkingAreaFunctionValue2) Then
          WorkingAreaFunctionValue1 = WorkingAreaFunctionValue1 + WorkingAreaFunctionValue2
          returnValue = SingleToString(WorkingAreaFunctionValue1)
        Else
          ' This branch runs only if the standard value "2" fails to parse. It replaces the result
          ' with that standard value.
          returnValue = OtherInstructionValue
        End If
      Else
        ' A non-numeric but non-empty value such as "N/A" passes through as it is. Only an empty
        ' value is turned into an error text.
        If returnValue.Length = 0 Then
          ' Fills the m_sError format with the rule ID "48551" and the operation "add to". The
          ' result is an error text rather than an empty string.
          returnValue = String.Format(m_sError, "48551", "add to")
        End If
      End If
      ' Logs the final result under rule 48551 with the Add action, whether it is the sum, the
      ' unparsed value or the error text.
      AddHistoryLogEntryStandardValueRule(48551, returnValue, AssemblyID, InstructionID, -1, -1,
                                          BomHistoryActions.Add, BomHistoryTargets.CurrentValue, "2")

    End If

    Return returnValue

  End Function
#End Region

#Region "Case 598"

  ''' <summary>
  ''' Works the same way as the height case, but reads "Noble Panel #4 Width" and uses rules 48547
  ''' and 48552. For example, a width of "30" gives "32" after the +2 step, as far as SingleToString
  ''' formats 32.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case598(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 4 +++
    ' I9682 : 48547 + 738 (Noble Panel #4 Width) + 2
    ' Noble Panel #4 Width

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherInstructionValue As String = String.Empty
    Dim WorkingAreaFunctionValue1 As Single = Nothing
    Dim WorkingAreaFunctionValue2 As Single = Nothing
    Dim LookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    Dim OK As Boolean
    OK = True
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #4 Width")
      returnValue = OtherInstructionValue
      ' Logs the width fetched from the current assembly under rule 48547, before 2 is added.
      AddHistoryLogEntryVirtualFunctionRule(48547, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #4 Width"})
      ' StandardValue
      OtherInstructionValue = "2"
      ' Adds 2 only if both strings parse as Single. Otherwise the fetched text is kept, or an
      ' error is produced if it is empty.
      If FormatAsSingle(returnValue, WorkingAreaFunctionValue1) Then
        If FormatAsSingle(OtherInstructionValue, WorkingAreaFunctionValue2) Then
          WorkingAreaFunctionValue1 = WorkingAreaFunctionValue1 + WorkingAreaFunctionValue2
          returnValue = SingleToString(WorkingAreaFunctionValue1)
        Else
          returnValue = OtherInstructionValue
        End If
      Else
        If returnValue.Length = 0 Then
          ' The rule ID in the error text, "48552", is the same as the one logged below, so a
          ' failed addition can be traced to this step.
          returnValue = String.Format(m_sError, "48552", "add to")
        End If
      End If
      ' The log records the value after the addition attempt, not the width that was fetched.
      AddHistoryLogEntryStandardValueRule(48552, returnValue, AssemblyID, InstructionID, -1, -1,
                                          BomHistoryActions.Add, BomHistoryTargets.CurrentValue, "2")

    End If

    ' The result is a numeric string when the width parsed, otherwise the raw width or the error
    ' text.
    Return returnValue

  End Function
#End Region

#Region "Case 602"

  ''' <summary>
  ''' Works like the height case, but uses rules 48553 and 48554 and lookup tables "369" and "377".
  ''' The product type decides which one of the two lookups supplies the result.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case602(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 3 +++
    ' I9694 : Check Rule 48554 id true then Rule 48553
    ' Noble Panel #4 Width- Door

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherLookup As String
    Dim newValue As String
    OtherLookup = String.Empty
    newValue = ""
    Dim OK As Boolean
    Dim iV602 As New WindowInfo_WNAIV602(w)

    ' Rule 48553 is set before the guard, so the door-branch lookup runs with this rule's ID.
    Rule.SetMainProperties(48553, 0, 602, 0, 0, 0)
    ' Any product type other than Quebec_Sidelite takes the door-panel branch.
    OK = iV602.iPType <> ProductTypes.Quebec_Sidelite
    If OK Then
      Rule.SetLookupProperties(322, 369, "Noble Panel #4 Width- Door")
      newValue = CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.QuestionVariable, iV602.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel"))
      ' The lookup key is the resolved answer to the "Executive Panel" question, looked up in
      ' table "369".
      OtherLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(newValue, String.Empty, String.Empty, "369")
      returnValue = OtherLookup
      AddHistoryLogEntryLookupTableRule(48553, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Create_WO_Op,
                                        BomHistoryTargets.CurrentValue, "Noble Panel #4 Width- Door")
    End If

    ' Reconfigures the shared rule for the sidelite branch. This has no effect on returnValue
    ' unless the guard below passes.
    Rule.SetMainProperties(48554, 0, 602, 0, 0, 0)
    ' This is the exact opposite of the door guard, so it never overwrites a door result.
    OK = iV602.iPType = ProductTypes.Quebec_Sidelite
    If OK Then
      Rule.SetLookupProperties(330, 377, "Noble Panel #4 Width- Sidelite")
      newValue = CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer",
                                                                RuleVariableTypes.QuestionVariable,
                                                                iV602.QV4_SidelitePanel_SideliteExecutivePanelAnswer,
                                                                RuleSections.DoorPanel, "Sidelite Panel",
                                                                "Sidelite Executive Panel"))
      ' Uses the sidelite answer as the key into table "377".
      OtherLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(newValue, String.Empty, String.Empty, "377")
      returnValue = OtherLookup
      AddHistoryLogEntryLookupTableRule(48554, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Create_WO_Op,
                                        BomHistoryTargets.CurrentValue, "Noble Panel #4 Width- Sidelite")
    End If

    ' Exactly one branch ran, so this is that branch's lookup result.
    Return returnValue

  End Function
#End Region

#Region "Case 615"

  ''' <summary>
  ''' Builds a code string in the form "H-" + width + "X" + height + "-W141-NPA". The assembly ID
  ''' picks which panel's width and height are read. The four ID groups do not overlap, so at most
  ''' one width and one height are appended, and both come from the same panel. For example, ID 96
  ''' with width "12.5" and height "30" gives "H-12.5X30-W141-NPA". An ID outside all groups gives
  ''' "H-X-W141-NPA".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case615(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 4 +++
    ' I9699 : 'H-' + Current Assembly Noble Panel #1 Width + Current Assembly Noble Panel #2 Width + Current Assembly Noble Panel #3 Width + Current Assembly Noble Panel #4 Width + 'X' + Current Assembly Noble Panel #1 Height + Current Assembly Noble Panel #2 Height + Current Assembly Noble Panel #3 Height + Current Assembly Noble Panel #4 Height + '-W141-NPA'
    ' I9700 : 'H-'
    ' I9701 : []Select Current Assembly Noble Panel #1 Width
    ' I9702 : []Select Current Assembly Noble Panel #2 Width
    ' I9703 : []Select Current Assembly Noble Panel #3 Width
    ' I9704 : []Select Current Assembly Noble Panel #4 Width
    ' I9705 : 'X'
    ' I9706 : []Select Current Assembly Noble Panel #1 Height
    ' I9707 : []Select Current Assembly Noble Panel #2 Height
    ' I9708 : []Select Current Assembly Noble Panel #3 Height
    ' I9709 : []Select Current Assembly Noble Panel #4 Height
    ' I9710 : '-W141-NPA'

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherInstructionValue As String = String.Empty
    ' Shared by every Get Other Assembly Instruction Value step below. Each step reads a named
    ' instruction from the current assembly.
    Dim LookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    Dim OK As Boolean
    OK = True
    If OK Then
      ' StandardValue
      OtherInstructionValue = "H-"
      ' The prefix starts the string. Later steps only append, so this step must stay first.
      returnValue = OtherInstructionValue
      ' Only this first step logs Create_WO_Op. Each later step logs Append, together with the
      ' running string after its own append.
      AddHistoryLogEntryStandardValueRule(48660, returnValue, AssemblyID, InstructionID, -1, -1,
                                          BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue, "H-")
    End If

    ' The panel #1 group. The same ID list guards the panel #1 height step, which is why width and
    ' height come from the same panel.
    OK = AssemblyID = 84 OrElse AssemblyID = 85 OrElse AssemblyID = 86 OrElse AssemblyID = 87 OrElse AssemblyID = 91
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #1 Width")
      ' Appends the width, or nothing if the lookup returns an empty string.
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48665, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #1 Width"})
    End If

    ' The panel #2 group. It must stay disjoint from the other groups, or two widths would be
    ' concatenated without a separator.
    OK =
      AssemblyID = 96 OrElse AssemblyID = 97 OrElse AssemblyID = 98 OrElse AssemblyID = 99 OrElse AssemblyID = 100
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #2 Width")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48670, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #2 Width"})
    End If

    OK =
      AssemblyID = 101 OrElse AssemblyID = 102 OrElse AssemblyID = 103 OrElse AssemblyID = 104 OrElse AssemblyID = 105
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #3 Width")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48675, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #3 Width"})
    End If

    ' The panel #4 group lists the same IDs as the panel #4 height guard, only in a different
    ' order.
    OK = AssemblyID = 110 OrElse AssemblyID = 106 OrElse AssemblyID = 107 OrElse AssemblyID = 108 OrElse
         AssemblyID = 109
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #4 Width")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48680, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #4 Width"})
    End If

    ' The "X" separator is appended for every assembly, even when no width was appended.
    OK = True
    If OK Then
      ' StandardValue
      OtherInstructionValue = "X"
      ' For ID 101 with a panel #3 width of "20", the running value becomes "H-20X".
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryStandardValueRule(48681, returnValue, AssemblyID, InstructionID, -1, -1,
                                          BomHistoryActions.Append, BomHistoryTargets.CurrentValue, "X")
    End If

    ' This repeats the width groups, so the height appended after "X" belongs to the same panel as
    ' the width.
    OK = AssemblyID = 84 OrElse AssemblyID = 85 OrElse AssemblyID = 86 OrElse AssemblyID = 87 OrElse AssemblyID = 91
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #1 Height")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48686, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #1 Height"})
    End If

    OK =
      AssemblyID = 96 OrElse AssemblyID = 97 OrElse AssemblyID = 98 OrElse AssemblyID = 99 OrElse AssemblyID = 100
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #2 Height")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48691, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #2 Height"})
    End If

    OK =
      AssemblyID = 101 OrElse AssemblyID = 102 OrElse AssemblyID = 103 OrElse AssemblyID = 104 OrElse AssemblyID = 105
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #3 Height")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48696, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #3 Height"})
    End If

    ' These are the panel #4 IDs. They match the panel #4 width guard.
    OK = AssemblyID = 110 OrElse AssemblyID = 106 OrElse AssemblyID = 107 OrElse
         AssemblyID = 108 OrElse AssemblyID = 109
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #4 Height")
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(48701, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Append, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #4 Height"})
    End If

    OK = True
    If OK Then
      ' StandardValue
      OtherInstructionValue = "-W141-NPA"
      ' The fixed suffix is always appended last, after the height step.
      returnValue = returnValue & OtherInstructionValue
      AddHistoryLogEntryStandardValueRule(48702, returnValue, AssemblyID, InstructionID, -1, -1,
                                          BomHistoryActions.Append, BomHistoryTargets.CurrentValue, "-W141-NPA")
    End If

    ' The result is the whole concatenation. Its width and height segments are empty when the
    ' assembly ID matches no group.
    Return returnValue

  End Function
#End Region

#Region "Case 650"

  ''' <summary>
  ''' Returns the height of one Noble panel, chosen by the assembly ID. Each of the four groups
  ''' holds ten IDs, and no ID appears in two groups, so at most one branch assigns the result. An
  ''' ID outside all four groups returns an empty string.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case650(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 3 +++
    ' I9691 : Get Other Assembly Noble Panel #1 Height( Height Of Noble Panel #1 ) + Get Other Assembly Noble Panel #2 Height( Height Of Noble Panel #2 ) + Get Other Assembly Noble Panel #3 Height( Height Of Noble Panel #3 ) + Get Other Assembly Noble Panel #4 Height( Height Of Noble Panel #4 )
    ' I9692 : Get Other Assembly [] Noble Panel #1 Height( Height Of Noble Panel #1 )
    ' I9693 : Get Other Assembly [] Noble Panel #4 Height( Height Of Noble Panel #4 )

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherInstructionValue As String = String.Empty
    ' Provides the window and assembly context to each of the four height lookups.
    Dim LookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    Dim OK As Boolean
    ' Panel #1 group. It includes the five panel #1 IDs used in case 615, plus 55 to 59.
    OK = AssemblyID = 84 OrElse AssemblyID = 85 OrElse AssemblyID = 86 OrElse AssemblyID = 87 OrElse
         AssemblyID = 91 OrElse AssemblyID = 55 OrElse AssemblyID = 56 OrElse AssemblyID = 57 OrElse
         AssemblyID = 58 OrElse AssemblyID = 59
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #1 Height")
      ' This assigns rather than appends, so the result is a single panel's height, not a sum.
      returnValue = OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(54834, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #1 Height"})
    End If

    ' Panel #2 group. It includes IDs 96 to 100 plus 60 and 68 to 71.
    OK =
      AssemblyID = 96 OrElse AssemblyID = 97 OrElse AssemblyID = 98 OrElse AssemblyID = 99 OrElse
      AssemblyID = 100 OrElse AssemblyID = 71 OrElse AssemblyID = 70 OrElse AssemblyID = 69 OrElse
      AssemblyID = 68 OrElse AssemblyID = 60
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #2 Height")
      returnValue = OtherInstructionValue
      ' Each branch logs under its own rule ID with Create_WO_Op, because the value is set, not
      ' accumulated.
      AddHistoryLogEntryVirtualFunctionRule(54844, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #2 Height"})
    End If

    ' Panel #3 group. It includes IDs 101 to 105 plus 111 to 115.
    OK = AssemblyID = 101 OrElse AssemblyID = 102 OrElse AssemblyID = 103 OrElse AssemblyID = 104 OrElse
         AssemblyID = 105 OrElse AssemblyID = 111 OrElse AssemblyID = 112 OrElse AssemblyID = 113 OrElse
         AssemblyID = 114 OrElse AssemblyID = 115
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #3 Height")
      returnValue = OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(54854, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #3 Height"})
    End If

    ' Panel #4 group. It includes IDs 106 to 110 plus 116 to 120.
    OK = AssemblyID = 106 OrElse AssemblyID = 107 OrElse AssemblyID = 108 OrElse AssemblyID = 109 OrElse
         AssemblyID = 110 OrElse AssemblyID = 116 OrElse AssemblyID = 117 OrElse AssemblyID = 118 OrElse
         AssemblyID = 119 OrElse AssemblyID = 120
    If OK Then
      ' Get Other Assembly Instruction Value
      OtherInstructionValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes, "Current Assembly", "Noble Panel #4 Height")
      returnValue = OtherInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(54864, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Other Assembly Instruction Value",
                                            New String() {"Current Assembly", "Noble Panel #4 Height"})
    End If

    ' For example, assembly 58 returns the current assembly's "Noble Panel #1 Height" value.
    Return returnValue

  End Function
#End Region

#Region "Case 236"

  ''' <summary>
  ''' Returns the display name of the window's current answer to an executive-panel question.
  ''' Whether ShortDescriptionIDList contains 21 decides between the door-panel and the
  ''' sidelite-panel question.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case236(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer,
                                                     ByVal InstructionID As Integer) As String
    ' +++ Instruction.StepNumber = 1 +++
    ' I9629 : Get Question Current Answer Display Name (Window) - Check Rule 0007... then Rule 0008
    ' [321] Get Question Current Answer Display Name (Window)
    ' [329] Get Question Current Answer Display Name (Window)

    Dim returnValue As String = String.Empty
    Dim w As AWindow = SourceWindow
    Dim ParentWrapping As MIREVELWrapping = Nothing
    Dim GrilleApp As AGrilleApp = Nothing
    ParentWrapping = w.ParentWrapping
    GrilleApp = w.Grilleapp
    Dim Rule As New BOMRule
    Rule.Window = w
    Rule.Wrapping = ParentWrapping
    Rule.GrilleApp = GrilleApp

    Dim OtherInstructionValue As String = String.Empty
    ' Carries the window and assembly context that the question lookup needs to find the current
    ' answer.
    Dim LookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    Dim OK As Boolean
    ' This guard is the exact negation of the one below, so exactly one question is read.
    OK = Not ShortDescriptionIDList.Contains(21)
    If OK Then
      ' Get Question Current Answer Display Name (Window)
      OtherInstructionValue = GetWindowQuestionCurrentAnswerDisplayName(LookupRoutineAttributes, "Door Panel",
                                                                        "Executive Panel")
      returnValue = OtherInstructionValue
      ' Logs the door-panel answer under rule 7529, together with the section and question
      ' arguments that were used.
      AddHistoryLogEntryVirtualFunctionRule(7529, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Question Current Answer Display Name (Window)",
                                            New String() {"Door Panel", "Executive Panel"})
    End If

    ' When 21 is in ShortDescriptionIDList, the sidelite executive-panel answer is used instead.
    OK = ShortDescriptionIDList.Contains(21)
    If OK Then
      ' Get Question Current Answer Display Name (Window)
      OtherInstructionValue = GetWindowQuestionCurrentAnswerDisplayName(LookupRoutineAttributes, "Sidelite Panel",
                                                                        "Sidelite Executive Panel")
      returnValue = OtherInstructionValue
      ' Logs under rule 7530, the sidelite counterpart of rule 7529.
      AddHistoryLogEntryVirtualFunctionRule(7530, returnValue, AssemblyID, InstructionID, -1, -1,
                                            BomHistoryActions.Create_WO_Op, BomHistoryTargets.CurrentValue,
                                            "Get Question Current Answer Display Name (Window)",
                                            New String() {"Sidelite Panel", "Sidelite Executive Panel"})
    End If

    ' This is the display name from whichever branch ran. It is empty only if that question lookup
    ' returned an empty value.
    Return returnValue

  End Function
#End Region

#End Region

End Class
