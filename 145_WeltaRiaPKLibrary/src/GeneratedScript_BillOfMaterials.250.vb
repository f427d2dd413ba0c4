' Computes bill-of-materials instruction values for the heights and widths of Noble panels 2, 3
' and 4 on a window. Each private function returns its value as a string and records how that
' value was reached through the AddHistoryLogEntry methods. The functions take two shapes. The
' lookup functions read the window's product type through a WindowInfo_WNAIV object and run one of
' two attribute lookups: a door lookup for any type other than APT_NobleFlatPanel, and a sidelite
' lookup for that type. The offset functions fetch a dimension that another instruction of the
' current assembly has already produced, add a fixed 1 or 2 to it, and return an error text when
' that dimension is empty.
#Region " Imports "

Imports WeltaRia.VSA
Imports WeltaRia.ProductConstants

#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Private Methods "

#Region " Get Instruction Value - Start 48509 "

    ''' <summary>
    ''' Returns the Noble panel 2 height by lookup. A product type other than APT_NobleFlatPanel
    ''' uses the door lookup (properties 317 and 364, rule 48525); APT_NobleFlatPanel uses the
    ''' sidelite lookup (325 and 372, rule 48555). The two If tests are complements, so exactly one
    ''' lookup runs and supplies the result, with no arithmetic applied afterwards.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case604(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        ' ParentWrapping and Grilleapp are read directly off the window, so SourceWindow must not
        ' be Nothing. These three objects give the BOMRule its context before any rule is
        ' evaluated.
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCriteria As String = String.Empty
        Dim sLookupCriteria As String = ""
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing

        ' Start Instruction
        Dim WindowInfo_WNAIV604 As New WindowInfo_WNAIV604(window)
        ' Lookup Rule Number - 1 (Noble Panel 2 Height - Door)
        AssemblyRule.SetMainProperties(48525, 0, 604, 0, 0, 0)
        ' CSRuleVariableValue receives AssemblyRule, so SetMainProperties and SetLookupProperties
        ' must configure the rule before the criteria are built. The rule number 48525 given to
        ' SetMainProperties is the one logged below.
        If WindowInfo_WNAIV604.iPType <> ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(317, 364, "Noble Panel 2 Height - Door")
            ' The criteria are built from the door-panel answer held on WindowInfo_WNAIV604,
            ' together with the section and the two labels passed alongside it. The resulting
            ' string is what LookupAttribute searches with.
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV604.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.stAttributes, "Door Panel", "Executive Panel"))
            ' The fourth argument names the same lookup, 364, as the second number given to
            ' SetLookupProperties. Keep the two in step when renumbering.
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "364")
            ' Assigning to the function name sets the value that will be returned. Passing that
            ' name to the history call below reads this value; it does not call the function
            ' again.
            GetWindowInstructionValue_Case604 = sOtherValue
            ' This history entry is written only when the door branch runs. It names rule 48525
            ' and the lookup's description, and it logs the lookup result just assigned.
            AddHistoryLogEntryLookupTableRule(48525, GetWindowInstructionValue_Case604, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 2 Height - Door")
        End If
        ' Lookup Rule Number - 2 (Noble Panel 2 Height - Sidelite)
        AssemblyRule.SetMainProperties(48555, 0, 604, 0, 0, 0)
        ' The rule is reconfigured for 48555 whichever branch ran above. For a door product this
        ' test then fails, so nothing further in the function uses the new settings.
        If WindowInfo_WNAIV604.iPType = ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(325, 372, "Noble Panel 2 Height - Sidelite")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV604.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.stAttributes, "Sidelite Panel", "Sidelite Executive Panel"))
            ' The pairing works as in the door case: "372" here matches SetLookupProperties(325,
            ' 372).
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "372")
            GetWindowInstructionValue_Case604 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48555, GetWindowInstructionValue_Case604, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 2 Height - Sidelite")
        End If

    End Function
#End Region

#Region " Get Instruction Value - Start 48510 "

    ''' <summary>
    ''' Returns the Noble panel #2 height already computed for the current assembly, plus 2. For
    ''' example, a fetched "30.5" parses to 30.5; adding 2 gives 32.5, which SingleToString turns
    ''' back into the returned text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case608(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        ' sCurrentValue and sOtherFormattedValue are Singles despite the s prefix, and
        ' initialising them with Nothing gives 0.
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        ' lookupAttr carries SourceWindow and AssemblyID to GetOtherAssemblyInstructionValue,
        ' which is then asked for the instruction named "Noble Panel #2 Height" within "Current
        ' Assembly".
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        ' bCanProcess is fixed at True, so this block always runs.
        If bCanProcess Then
            ' The fetched text becomes the provisional result and is logged as virtual-function
            ' step 48511 before any arithmetic. The history therefore shows the value both before
            ' and after the offset.
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #2 Height")
            GetWindowInstructionValue_Case608 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48511, GetWindowInstructionValue_Case608, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Height"})

            ' sOtherValue is reused to hold the constant offset as text, so the offset goes
            ' through the same parse as the fetched value.
            sOtherValue = "2"

            ' FormatAsSingle reports whether the text parses as a Single and supplies the number
            ' through its second argument. Both the fetched value and the offset must parse before
            ' the sum is made.
            If FormatAsSingle(GetWindowInstructionValue_Case608, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    ' The sum is converted back to text because the function's result, and every
                    ' history entry, is a string.
                    GetWindowInstructionValue_Case608 = SingleToString(sCurrentValue)
                Else
                    ' If the offset text fails to parse, the offset itself replaces the fetched
                    ' value as the result.
                    GetWindowInstructionValue_Case608 = sOtherValue
                End If
            Else
                ' A fetched value that fails to parse is kept as it is unless it is empty, so a
                ' non-numeric text passes through unchanged. Only an empty value is replaced by
                ' m_sError, formatted with rule 48526 and the words "add to".
                If GetWindowInstructionValue_Case608.Length = 0 Then GetWindowInstructionValue_Case608 = String.Format(m_sError, "48526", "add to")
            End If
            ' The increment is logged under 48526 in every outcome, including the error text, with
            ' the offset "2" recorded as the standard value.
            AddHistoryLogEntryStandardValueRule(48526, GetWindowInstructionValue_Case608, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "2")
        End If

    End Function

#End Region

#Region " Get Instruction Value - Start 48215 "

    ''' <summary>
    ''' Applies the Case608 offset pattern to the Noble panel #2 width. It fetches the width from
    ''' the current assembly (logged as 48527) and adds 2, so a width of "24" gives 26. When the
    ''' fetched width is empty, it returns m_sError formatted with 48528.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case237(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCriteria As String = String.Empty
        Dim sLookupCriteria As String = ""
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #2 Width")
            GetWindowInstructionValue_Case237 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48527, GetWindowInstructionValue_Case237, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Width"})

            ' This offset of 2 matches the "2" logged under 48528 below, so change both together.
            sOtherValue = "2"

            If FormatAsSingle(GetWindowInstructionValue_Case237, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case237 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case237 = sOtherValue
                End If
            Else
                ' The error text and the history entry both use 48528, the standard-value step;
                ' the fetch step used 48527.
                If GetWindowInstructionValue_Case237.Length = 0 Then GetWindowInstructionValue_Case237 = String.Format(m_sError, "48528", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(48528, GetWindowInstructionValue_Case237, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "2")
        End If
    End Function

#End Region

#Region " Get Instruction Value - Start 48520 "

    ''' <summary>
    ''' Width counterpart of Case604 for Noble panel 2. Any product type other than
    ''' APT_NobleFlatPanel uses the door lookup 318/365 under rule 48529; APT_NobleFlatPanel uses
    ''' the sidelite lookup 326/373 under rule 48530. The result is whatever LookupAttribute
    ''' returns.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case593(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCriteria As String = String.Empty
        Dim sLookupCriteria As String = ""
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing

        ' Start Instruction
        Dim WindowInfo_WNAIV593 As New WindowInfo_WNAIV593(window)
        ' Lookup Rule Number - 1 (Noble Panel 2 Width- Door)
        AssemblyRule.SetMainProperties(48529, 0, 593, 0, 0, 0)
        ' The door path reads QV2_DoorPanel_ExecutivePanelAnswer, while the sidelite path below
        ' reads QV4_SidelitePanel_SideliteExecutivePanelAnswer. Each branch therefore depends on a
        ' different answer held on WindowInfo_WNAIV593.
        If WindowInfo_WNAIV593.iPType <> ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(318, 365, "Noble Panel 2 Width- Door")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV593.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.stAttributes, "Door Panel", "Executive Panel"))
            ' "365" must match the second SetLookupProperties number above, or the lookup and its
            ' configured rule disagree.
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "365")
            GetWindowInstructionValue_Case593 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48529, GetWindowInstructionValue_Case593, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 2 Width- Door")
        End If
        ' Lookup Rule Number - 2 (Noble Panel 2 Width- Sidelite)
        AssemblyRule.SetMainProperties(48530, 0, 593, 0, 0, 0)
        ' Rule 48530 is set before this test, so the sidelite history entry and criteria are tied
        ' to it rather than to 48529.
        If WindowInfo_WNAIV593.iPType = ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(326, 373, "Noble Panel 2 Width- Sidelite")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV593.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.stAttributes, "Sidelite Panel", "Sidelite Executive Panel"))
            ' "373" pairs with SetLookupProperties(326, 373).
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "373")
            GetWindowInstructionValue_Case593 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48530, GetWindowInstructionValue_Case593, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 2 Width- Sidelite")
        End If

    End Function

#End Region

#Region " Get Instruction Value - Start 48531 "

    ''' <summary>
    ''' Returns the Noble panel #3 height from the current assembly plus 1. The fetch is logged as
    ''' 48531 and the increment as 48532, so "40" becomes 41. An empty fetch yields the m_sError
    ''' text for 48532.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case613(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #3 Height")
            GetWindowInstructionValue_Case613 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48531, GetWindowInstructionValue_Case613, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Height"})

            ' The offset here is 1, not 2, and the history call below logs "1" to match.
            sOtherValue = "1"

            ' If the fetched text fails to parse, the else branch leaves it in place unless it is
            ' empty.
            If FormatAsSingle(GetWindowInstructionValue_Case613, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case613 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case613 = sOtherValue
                End If
            Else
                ' Only an empty fetch is turned into the error text; the number inserted is the
                ' increment rule 48532, not the fetch rule 48531.
                If GetWindowInstructionValue_Case613.Length = 0 Then GetWindowInstructionValue_Case613 = String.Format(m_sError, "48532", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(48532, GetWindowInstructionValue_Case613, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "1")
        End If

    End Function

#End Region

#Region " Get Instruction Value - Start 48534 "

    ''' <summary>
    ''' Width twin of Case613: returns the Noble panel #3 width plus 1. The fetch is logged as
    ''' 48533, and the increment or the empty-value error as 48534.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case600(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #3 Width")
            GetWindowInstructionValue_Case600 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48533, GetWindowInstructionValue_Case600, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Width"})

            sOtherValue = "1"

            ' With a fetched "18.25", sCurrentValue becomes 18.25 and the sum 19.25; the returned
            ' string is whatever SingleToString makes of 19.25.
            If FormatAsSingle(GetWindowInstructionValue_Case600, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case600 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case600 = sOtherValue
                End If
            Else
                ' An empty fetched width gives m_sError formatted with "48534" and "add to".
                If GetWindowInstructionValue_Case600.Length = 0 Then GetWindowInstructionValue_Case600 = String.Format(m_sError, "48534", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(48534, GetWindowInstructionValue_Case600, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "1")
        End If
    End Function

#End Region

#Region " Get Instruction Value - Start 48540 "

    ''' <summary>
    ''' Returns the Noble panel 3 height by lookup, following Case604. A product type other than
    ''' APT_NobleFlatPanel uses the door lookup 319/366 under rule 48535; APT_NobleFlatPanel uses
    ''' the sidelite lookup 327/374 under rule 48536.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case605(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCriteria As String = String.Empty
        Dim sLookupCriteria As String = ""
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing

        ' Start Instruction
        Dim WindowInfo_WNAIV605 As New WindowInfo_WNAIV605(window)
        ' Lookup Rule Number - 1 (Noble Panel 3 Height - Door)
        AssemblyRule.SetMainProperties(48535, 0, 605, 0, 0, 0)
        ' This door test and the sidelite test further down compare the same iPType with the same
        ' constant, one with <> and one with =. The result is therefore always set by exactly one
        ' of them.
        If WindowInfo_WNAIV605.iPType <> ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(319, 366, "Noble Panel 3 Height - Door")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV605.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.stAttributes, "Door Panel", "Executive Panel"))
            ' "366" matches the second SetLookupProperties number for the door lookup.
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "366")
            GetWindowInstructionValue_Case605 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48535, GetWindowInstructionValue_Case605, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 3 Height - Door")
        End If
        ' Lookup Rule Number - 2 (Noble Panel 3 Height - Sidelite)
        AssemblyRule.SetMainProperties(48536, 0, 605, 0, 0, 0)
        If WindowInfo_WNAIV605.iPType = ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(327, 374, "Noble Panel 3 Height - Sidelite")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV605.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.stAttributes, "Sidelite Panel", "Sidelite Executive Panel"))
            ' "374" matches SetLookupProperties(327, 374) for the sidelite lookup.
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "374")
            GetWindowInstructionValue_Case605 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48536, GetWindowInstructionValue_Case605, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 3 Height - Sidelite")
        End If

    End Function
#End Region

#Region " Get Instruction Value - Start 48511 "

    ''' <summary>
    ''' Reads the same "Noble Panel #3 Height" instruction as Case613 but adds 2 instead of 1, so a
    ''' fetched "40" returns 42 here. The fetch is logged as 48537, and the increment or the
    ''' empty-value error as 48539.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case609(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #3 Height")
            GetWindowInstructionValue_Case609 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48537, GetWindowInstructionValue_Case609, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Height"})

            ' The offset of 2 is repeated as the "2" logged under 48539, so the two must agree.
            sOtherValue = "2"

            If FormatAsSingle(GetWindowInstructionValue_Case609, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case609 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case609 = sOtherValue
                End If
            Else
                ' The error uses 48539, the same number as the increment entry below.
                If GetWindowInstructionValue_Case609.Length = 0 Then GetWindowInstructionValue_Case609 = String.Format(m_sError, "48539", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(48539, GetWindowInstructionValue_Case609, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "2")
        End If

    End Function
#End Region

#Region " Get Instruction Value - Start 48512 "

    ''' <summary>
    ''' Reads "Noble Panel #3 Width" like Case600 but adds 2. The fetch is logged under 48538, and
    ''' the increment or the empty-value error under 48540.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case591(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #3 Width")
            GetWindowInstructionValue_Case591 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48538, GetWindowInstructionValue_Case591, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Width"})

            ' A fetched "20" becomes 22 once this offset is added.
            sOtherValue = "2"

            If FormatAsSingle(GetWindowInstructionValue_Case591, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case591 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case591 = sOtherValue
                End If
            Else
                If GetWindowInstructionValue_Case591.Length = 0 Then GetWindowInstructionValue_Case591 = String.Format(m_sError, "48540", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(48540, GetWindowInstructionValue_Case591, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "2")
        End If
    End Function

#End Region

#Region " Get Instruction Value - Start 48521 "

    ''' <summary>
    ''' Returns the Noble panel 3 width by lookup. The door lookup 320/367 under rule 48541 applies
    ''' unless the type is APT_NobleFlatPanel; for that type the sidelite lookup 328/375 under rule
    ''' 48542 applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case594(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCriteria As String = String.Empty
        Dim sLookupCriteria As String = ""
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing

        ' Start Instruction
        Dim WindowInfo_WNAIV594 As New WindowInfo_WNAIV594(window)
        ' Lookup Rule Number - 1 (Noble Panel 3 Width- Door)
        AssemblyRule.SetMainProperties(48541, 0, 594, 0, 0, 0)
        If WindowInfo_WNAIV594.iPType <> ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(320, 367, "Noble Panel 3 Width- Door")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV594.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.stAttributes, "Door Panel", "Executive Panel"))
            ' "367" must match the second SetLookupProperties number in this branch.
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "367")
            GetWindowInstructionValue_Case594 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48541, GetWindowInstructionValue_Case594, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 3 Width- Door")
        End If
        ' Lookup Rule Number - 2 (Noble Panel 3 Width- Sidelite)
        AssemblyRule.SetMainProperties(48542, 0, 594, 0, 0, 0)
        If WindowInfo_WNAIV594.iPType = ProductTypes.APT_NobleFlatPanel Then
            AssemblyRule.SetLookupProperties(328, 375, "Noble Panel 3 Width- Sidelite")
            sLookupCriteria = CSRuleVariableValue(AssemblyRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.itAttribute, WindowInfo_WNAIV594.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.stAttributes, "Sidelite Panel", "Sidelite Executive Panel"))
            ' "375" pairs with SetLookupProperties(328, 375).
            sOtherValue = DataAccess.LookupAttribute(sLookupCriteria, String.Empty, String.Empty, "375")
            GetWindowInstructionValue_Case594 = sOtherValue
            AddHistoryLogEntryLookupTableRule(48542, GetWindowInstructionValue_Case594, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Noble Panel 3 Width- Sidelite")
        End If

    End Function

#End Region

#Region " Get Instruction Value - Start 48543 "

    ''' <summary>
    ''' Returns the Noble panel #4 height from the current assembly plus 1. The fetch is logged as
    ''' 48543, and the increment or the empty-value error as 48544.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case614(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            ' The instruction name passed here is repeated in the history argument array, so
            ' change both together.
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #4 Height")
            GetWindowInstructionValue_Case614 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48543, GetWindowInstructionValue_Case614, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Height"})

            sOtherValue = "1"

            If FormatAsSingle(GetWindowInstructionValue_Case614, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case614 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case614 = sOtherValue
                End If
            Else
                ' An empty fetched height gives m_sError formatted with "48544" and "add to"; a
                ' non-numeric one is returned unchanged.
                If GetWindowInstructionValue_Case614.Length = 0 Then GetWindowInstructionValue_Case614 = String.Format(m_sError, "48544", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(48544, GetWindowInstructionValue_Case614, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "1")
        End If
    End Function

#End Region

#Region " Get Instruction Value - Start 48546 "

    ''' <summary>
    ''' Returns the Noble panel #4 width plus 1. The fetch is logged as 48545, and the increment or
    ''' the empty-value error as 48546. A fetched "12" returns 13; an empty one returns m_sError
    ''' formatted with "48546" and "add to".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case601(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grille = window.Grilleapp
        Dim AssemblyRule As New BOMRule
        AssemblyRule.Window = window
        AssemblyRule.Wrapping = wrapping
        AssemblyRule.GrilleApp = grille
        Dim sOtherValue As String = String.Empty
        Dim sCurrentValue As Single = Nothing
        Dim sOtherFormattedValue As Single = Nothing
        Dim lookupAttr As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bCanProcess As Boolean
        bCanProcess = True

        If bCanProcess Then
            sOtherValue = GetOtherAssemblyInstructionValue(lookupAttr, "Current Assembly", "Noble Panel #4 Width")
            GetWindowInstructionValue_Case601 = sOtherValue
            AddHistoryLogEntryVirtualFunctionRule(48545, GetWindowInstructionValue_Case601, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaChanged, BomHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Width"})

            ' This offset of 1 matches the "1" logged under 48546 below.
            sOtherValue = "1"

            If FormatAsSingle(GetWindowInstructionValue_Case601, sCurrentValue) Then
                If FormatAsSingle(sOtherValue, sOtherFormattedValue) Then
                    sCurrentValue = sCurrentValue + sOtherFormattedValue
                    GetWindowInstructionValue_Case601 = SingleToString(sCurrentValue)
                Else
                    GetWindowInstructionValue_Case601 = sOtherValue
                End If
            Else
                If GetWindowInstructionValue_Case601.Length = 0 Then GetWindowInstructionValue_Case601 = String.Format(m_sError, "48546", "add to")
            End If
            ' The history entry is written even when the result is the error text, so the log
            ' always closes with this increment step.
            AddHistoryLogEntryStandardValueRule(48546, GetWindowInstructionValue_Case601, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaIncrement, BomHistoryTargets.bhtValue, "1")
        End If
    End Function

#End Region

#End Region

End Class
