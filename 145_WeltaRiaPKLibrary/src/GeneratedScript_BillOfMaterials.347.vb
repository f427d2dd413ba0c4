Imports System.Data.SqlClient
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.PKLibrary.PK1
Imports WeltaRia.ClassLibrary
Imports WeltaRia.PKLibrary.PK3
Imports WeltaRia.PKLibrary.PK40

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region " Tooling Start "
#Region " Properties "

   'Tooling Methods
   Private Function GetWindowInstructionValue_Case752_R67149(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Local Variable Declarations ]-----------------------------------------
       Dim sRC As String = String.Empty

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67152, 0, 752, 0, 0, 0)


       '[ CS Rule - 67152 ]-----------------------------------------------------
       '[ LOOKUP Grille Color [=] Value Answer: White ]------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.QuestionValue, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "White" Then
           ' All three colour rules compare the same answer against different exact strings, so
           ' at most one of W, K and O is appended. Any answer other than these three leaves rc
           ' as passed in.
           sRC = "W"
           rc += sRC
           ' The log receives rc after the append, so it holds the whole code built so far, while
           ' the last argument is only this rule's letter. For example, rc "AB" with White is
           ' logged as "ABW" with "W".
           AddHistoryLogEntryStandardValueRule(67152, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "W")
       End If

       '[ CS Rule - 67148 ]-----------------------------------------------------
       oRule.SetMainProperties(67148, 0, 752, 0, 0, 0)
       '[ LOOKUP Grille Color [=] Value Answer: Brass ]------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.QuestionValue, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "Brass" Then
           sRC = "K"
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67148, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "K")
       End If

       '[ CS Rule - 67150 ]-----------------------------------------------------
       oRule.SetMainProperties(67150, 0, 752, 0, 0, 0)
       '[ LOOKUP Grille Color [=] Value Answer: Pewter ]------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_GrilleColorAnswer", RuleVariableTypes.QuestionValue, gaProps.QV16_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "Pewter" Then
           sRC = "O"
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67150, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "O")
       End If


       ' This returns the caller's code plus at most one colour letter.
       Return rc
   End Function
   ''' <summary>
   ''' This always appends the constant "X" to whatever code was passed in.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case752_R67154(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Local Variable Declarations ]-----------------------------------------
       Dim sRC As String = String.Empty

       '[ CS Rule - 67153 ]-----------------------------------------------------
       '[ CONSTANT X [=] Value Constant: X ]------------------------------------
       If True Then
           ' This rule has no condition: every call appends exactly one "X", so two calls on ""
           ' give "XX".
           sRC = "X"
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67153, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "X")
       End If


       Return rc
   End Function
   ''' <summary>
   ''' This routes on the operating panel answer to the left or right screen rules. The two answers
   ''' are distinct exact strings, so at most one branch runs. Any other answer, including the
   ''' 3LITE answers routed in R67204, returns rc unchanged.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case752_R67202(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67215, 0, 0, 0, 0, 0)

       '[ [67215] CS Rule - Left Operating Panel (Exterior View) ]--------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Left Operating Panel (Exterior View) ]--------
       If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" Then
           ' The result must be assigned back to rc. rc is passed ByVal, so the letters the
           ' nested rules append reach this method only through the return value. The nested call
           ' also resets the shared oRule with its own rule ids, so each block below sets them
           ' again before its own lookup.
           rc = GetWindowInstructionValue_Case752_R67215(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67216, 0, 0, 0, 0, 0)

       '[ [67216] CS Rule - Right Operating Panel (Exterior View) ]-------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Right Operating Panel (Exterior View) ]-------
       If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" Then
           ' The same assign-back rule applies here. After this call, oRule holds whatever
           ' properties the nested rules set last.
           rc = GetWindowInstructionValue_Case752_R67216(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
       End If


       ' If neither answer matched, rc comes back exactly as passed in.
       Return rc
   End Function
   ''' <summary>
   ''' These are the screen letters for a left operating panel: "L" or "l" for a sliding screen,
   ''' depending on installation and assembly, and "G" for no screen. A screen option other than
   ''' None or One Sliding Screen appends nothing.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case752_R67215(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Local Variable Declarations ]-----------------------------------------
       Dim sRC As String = String.Empty

       '[ CS Rule - 67201 ]-----------------------------------------------------
       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67201, 0, 752, 0, 0, 0)

       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Installation [=] Value Answer: Installed Screen ]-------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: Knocked Down ]---------------------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: FA Mobile panel Loose Handle Installed ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: FA Mobile panel Loose Handle Kit ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: Knocked Down (Frame Assembled) ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: Knocked Down (Frame Assembled, Handle Installed) ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       If (CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.None, "Screen", "Screen Installation")) = "Installed Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "FA Mobile panel Loose Handle Installed" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "FA Mobile panel Loose Handle Kit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: L ]----------------------------
           sRC = "L"
           ' The condition has six alternatives, each needing One Sliding Screen: either an
           ' installed screen, or one of five assembly answers whatever the installation. This If
           ' and the two below are separate blocks, not Else branches, so one call can append
           ' more than one letter. For example, One Sliding Screen with Loose Screen and assembly
           ' Knocked Down turns "X" into "XLl".
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67201, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "L")
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67208, 0, 752, 0, 0, 0)

       '[ CS Rule - 67208 ]-----------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: None ]-------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "None" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: G ]----------------------------
           sRC = "G"
           ' A screen option of None cannot also satisfy the sliding-screen rules, so "G" is
           ' never appended together with "L" or "l".
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67208, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "G")
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67210, 0, 752, 0, 0, 0)

       '[ CS Rule - 67210 ]-----------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Installation [=] Value Answer: Loose Screen ]-----------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.None, "Screen", "Screen Installation")) = "Loose Screen" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: l ]----------------------------
           sRC = "l"
           ' Lower-case "l" is a separate code from the upper-case "L" appended above; only the
           ' case tells them apart.
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67210, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "l")
       End If


       ' Letters are appended in the order of the blocks above, so moving a block changes the
       ' position of its letter in the code.
       Return rc
   End Function
   ''' <summary>
   ''' This mirrors R67215 for a right operating panel, with "R", "D" and "r" in place of "L", "G"
   ''' and "l". The conditions are copied, not shared, so a change to one set has no effect on the
   ''' other.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case752_R67216(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Local Variable Declarations ]-----------------------------------------
       Dim sRC As String = String.Empty

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67207, 0, 752, 0, 0, 0)

       '[ CS Rule - 67207 ]-----------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Installation [=] Value Answer: Installed Screen ]-------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: Knocked Down ]---------------------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: FA Mobile panel Loose Handle Installed ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: FA Mobile panel Loose Handle Kit ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: Knocked Down (Frame Assembled) ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OR ]------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Value Answer: Knocked Down (Frame Assembled, Handle Installed) ]-
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       If (CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.None, "Screen", "Screen Installation")) = "Installed Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "FA Mobile panel Loose Handle Installed" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "FA Mobile panel Loose Handle Kit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") _
           OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen") Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: R ]----------------------------
           sRC = "R"
           ' The alternatives are the same six as in rule 67201. For example, One Sliding Screen
           ' with Installed Screen turns "X" into "XR".
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67207, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "R")
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67209, 0, 752, 0, 0, 0)

       '[ CS Rule - 67209 ]-----------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: None ]-------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "None" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: D ]----------------------------
           sRC = "D"
           ' A screen option of None cannot also satisfy the sliding-screen rules, so "D" is
           ' never appended together with "R" or "r".
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67209, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "D")
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67211, 0, 752, 0, 0, 0)

       '[ CS Rule - 67211 ]-----------------------------------------------------
       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Installation [=] Value Answer: Loose Screen ]-----------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.None, "Screen", "Screen Installation")) = "Loose Screen" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: r ]----------------------------
           sRC = "r"
           ' Lower-case "r" differs from the "R" appended above only by case.
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67211, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "r")
       End If


       ' Letters are appended in the order of the blocks above, so moving a block changes the
       ' position of its letter in the code.
       Return rc
   End Function
   ''' <summary>
   ''' This has four routes on the operating panel answer. The 3LITE left and right answers, the
   ''' combined answer and the two center answers are all different strings from those tested in
   ''' R67202. Any answer matching none of them returns rc unchanged.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case752_R67204(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67221, 0, 0, 0, 0, 0)

       '[ [67221] CS Rule - Left Operating Panel (Exterior View 3LITE) ]--------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Left Operating Panel (Exterior View 3LITE) ]-
       If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" Then
           ' As in R67202, the nested result must be assigned back to rc or its letters are lost.
           rc = GetWindowInstructionValue_Case752_R67221(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67228, 0, 0, 0, 0, 0)

       '[ [67228] CS Rule - Right Operating Panel (Exterior View 3LITE) ]-------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Right Operating Panel (Exterior View 3LITE) ]-
       If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" Then
           ' The nested result must be assigned back to rc, since rc is passed ByVal.
           rc = GetWindowInstructionValue_Case752_R67228(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67232, 0, 0, 0, 0, 0)

       '[ [67232] CS Rule - Left & Right Operating Panels ]---------------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Left & Right Operating Panels ]--------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
           ' The nested result must be assigned back to rc, since rc is passed ByVal.
           rc = GetWindowInstructionValue_Case752_R67232(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
       End If

       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67239, 0, 0, 0, 0, 0)

       '[ [67239] CS Rule - Center Panel Operating ]----------------------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Center Panel Operating Left ]-----------------
       '[ OPERATOR OR ]---------------------------------------------------------------------------------------
       '[ LOOKUP Unit Type [=] Operating Panel (Exterior View): Center Panel Operating Right ]----------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionValue, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
           ' Either center answer runs the same nested rule set.
           rc = GetWindowInstructionValue_Case752_R67239(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
       End If


       ' rc carries the letters of at most one branch, because the tested answers are mutually
       ' exclusive exact strings.
       Return rc
   End Function
   ''' <summary>
   ''' These are the screen letters for a 3LITE left operating panel. Installation and screen side
   ''' are tested in separate blocks, so a sliding screen that is installed and on the Left side
   ''' turns "X" into "XgL". A sliding screen that is loose and on the right side appends nothing.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case752_R67221(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '[ Local Variable Declarations ]-----------------------------------------
       Dim sRC As String = String.Empty

       '[ CS Rule - 67203 ]-----------------------------------------------------
       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67203, 0, 752, 0, 0, 0)

       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Installation [=] Value Answer: Installed Screen ]-------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_ScreenInstallationAnswer", RuleVariableTypes.QuestionValue, winProps.QV22_Screen_ScreenInstallationAnswer, RuleSections.None, "Screen", "Screen Installation")) = "Installed Screen" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: g ]----------------------------
           sRC = "g"
           ' "g" is appended only for an installed sliding screen. A loose sliding screen gets no
           ' installation letter on this path, unlike the "l" and "r" of the non-3LITE paths.
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67203, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "g")
       End If

       '[ CS Rule - 72306 ]-----------------------------------------------------
       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(72306, 0, 752, 0, 0, 0)

       '[ LOOKUP Screen Option [=] Value Answer: One Sliding Screen ]-----------
       '[ OPERATOR And ]--------------------------------------------------------
       '[ LOOKUP Screen Side [=] Value Answer: Left ]---------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", RuleVariableTypes.QuestionValue, winProps.QV23_Screen_ScreenSideAnswer, RuleSections.None, "Screen", "Screen Side")) = "Left" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: L ]----------------------------
           sRC = "L"
           ' This rule tests Screen Side rather than installation and appends the same "L" as
           ' rule 67201. In the history log only the rule id, 72306, tells the two apart.
           rc += sRC
           AddHistoryLogEntryStandardValueRule(72306, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "L")
       End If

       '[ CS Rule - 67224 ]-----------------------------------------------------
       '[ Rule Set Main Properties ]--------------------------------------------
       oRule.SetMainProperties(67224, 0, 752, 0, 0, 0)

       '[ LOOKUP Screen Option [=] Value Answer: None ]-------------------------
       If CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionValue, winProps.QV21_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")) = "None" Then
           '[ Grid Variant - Instruction to Apply Value]----------------------
           '[ Rule Instruction Value Constant: - ]----------------------------
           sRC = "-"
           ' With no screen this path appends "-", where the non-3LITE left and right paths
           ' append "G" or "D".
           rc += sRC
           AddHistoryLogEntryStandardValueRule(67224, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.RuleReturnValue, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "-")
       End If


       ' rc comes back with any of "g", "L" or "-" appended, in that order. "-" is never appended
       ' with the other two, since it needs screen option None.
       Return rc
   End Function
#End Region
#End Region
End Class
