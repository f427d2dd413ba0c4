' Computes default part quantities for a bill of materials: each GetWindowPartValue_Case method
' takes a window, an assembly ID and a part ID and returns a quantity as a string, or an empty
' string when none of its rules applies. Every method wraps the window, its parent wrapping and
' its grille app in a fresh BOMRule, may read product data through a WindowInfo_WNPV object built
' from the same window, and then tests its rules in order. Each matching rule overwrites the
' running result and writes a history entry under its own rule number, so when several rules match
' the last one wins while every match stays in the log. Rules that read questionnaire answers
' first call SetMainProperties on the BOMRule and then read through CSRuleVariableValue. The _R
' helper methods take the running result by value and hand it back, changed only if their own rule
' matches.
Option Strict Off
Option Explicit On

Imports WeltaRia.TVProperties
Imports WeltaRia.Common
Imports WeltaRia.Common.LanguageDependentData
Imports WeltaRia.VSADBMap
Imports WeltaRia.VSADB
Imports WeltaRia.VSAFile


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Rule 68572 has no condition, so this returns "1" for every window and the result is never
    ''' empty.
    ''' </summary>
    Private Function GetWindowPartValue_Case450(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' rc is what the caller receives; it stays empty unless a rule below assigns it, and an
        ' empty string means no quantity was set.
        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        ' The window must not be null here, since its properties are read straight away. The
        ' wrapping and grille app are taken from it so all three can be put on the rule object.
        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        ' Each call builds its own BOMRule, so no rule context is carried from one call or method
        ' to the next.
        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'V-0078 Solid Grille/Rectangle Trim: Default Qty to 1
            value = "1"
            rc = value
            ' Records the default with rule number 68572, the assembly and part it applies to, the
            ' action and target kinds, and the value a second time as a literal. The -1 arguments
            ' are passed as they stand in every method here.
            AddHistoryLogEntryStandardValueRule(68572, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Starts from an unconditional "1" (rule 68573); sliding screens may then be raised to "2" by
    ''' the panel rule in the helper below.
    ''' </summary>
    Private Function GetWindowPartValue_Case448(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        ' Built from the same window; supplies the base product type and the operating-panel
        ' answer that the helper reads.
        Dim winProps As WindowInfo_WNPV448 = New WindowInfo_WNPV448(oVSAWindow)
        If True Then   'V-0083 Full Screen Aluminum: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(68573, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        ' Only sliding screens reach the panel rule. Any other product type keeps the "1" set
        ' above.
        If winProps.iBasePType = ProductTypes.SlidingScreen Then
            ' The helper receives the current "1" and returns either that value or "2", so the
            ' result here is never empty.
            rc = GetWindowPartValue_Case448_R89990(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Raises the quantity to "2" when the operating side of the center panel matches the assembly.
    ''' Example: assembly 193 with "Center Panel Operating Left" gives "2"; assembly 193 with
    ''' "Center Panel Operating Right" or assembly 195 returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case448_R89990(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV448) As String
        Dim value As String = String.Empty
        ' Puts rule number 89989 and case 448 on oRule before oRule is passed to the answer
        ' lookups; the same rule number is logged below.
        oRule.SetMainProperties(89989, 0, 0, 448, 0, 0)
        ' The assembly test comes first in each AndAlso, so the answer is fetched only for
        ' assemblies 193 and 194, and only once per evaluation. Each clause compares the whole
        ' answer string, not a part of it.
        If ((AssemblyID = 193) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.InputVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse
           ((AssemblyID = 194) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.InputVariable, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(89989, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 68574 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case451(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'X-0100 Grille (Mull Display): Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(68574, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 68606 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case455(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0004 FAKE GRILLE: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(68606, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 68607 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case454(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0008 Installation Tape (Shiny Diamond Only): Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(68607, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses 1 or 2 from the screen option answer. The two conditions below are exact
    ''' complements, so exactly one rule fires and the result is never empty.
    ''' </summary>
    Private Function GetWindowPartValue_Case441(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV441 = New WindowInfo_WNPV441(oVSAWindow)
        ' Each rule puts its own number on oRule before reading the answer: 67829 here and 67830
        ' below.
        oRule.SetMainProperties(67829, 0, 0, 441, 0, 0)
        ' True when the answer is null or empty, or does not contain "two" anywhere, ignoring
        ' case. The null-or-empty test runs first and short-circuits, so IndexOf is never called
        ' on a null answer. Example: "" or "Standard" gives "1".
        If (Not (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.InputVariable, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.InputVariable, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")).IndexOf("two", System.StringComparison.InvariantCultureIgnoreCase) >= 0)) Then   'Z-0034 Screen/Single Track: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(67829, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        oRule.SetMainProperties(67830, 0, 0, 441, 0, 0)
        ' Reads as: the answer is not empty and contains "two" in any letter case, as a substring
        ' anywhere in the text. Example: "Two Track" or "TWO-TRACK" gives "2". The answer is
        ' fetched again for each clause, through a new RuleVariable.
        If (Not (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.InputVariable, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option"))) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_ScreenOptionAnswer", RuleVariableTypes.InputVariable, winProps.QV2_Screen_ScreenOptionAnswer, RuleSections.None, "Screen", "Screen Option")).IndexOf("two", System.StringComparison.InvariantCultureIgnoreCase) < 0)) Then   'Z-0035 Screen/Double Track: Default Qty to 2
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(67830, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 67837 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case442(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0042 Screen Track PVC: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(67837, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 1 gets "6" under rule 67841.
    ''' </summary>
    Private Function GetWindowPartValue_Case443(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV443 = New WindowInfo_WNPV443(oVSAWindow)
        ' Any series other than 1 leaves rc empty, so the caller gets no quantity for this part.
        If winProps.iSeriesID = 1 Then
            value = "6"
            rc = value
            AddHistoryLogEntryStandardValueRule(67841, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "6")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 1 gets "4" under rule 67842. Any other series returns an empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case444(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV444 = New WindowInfo_WNPV444(oVSAWindow)
        If winProps.iSeriesID = 1 Then
            value = "4"
            rc = value
            AddHistoryLogEntryStandardValueRule(67842, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 1 gets "3" under rule 67846. Any other series returns an empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case445(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV445 = New WindowInfo_WNPV445(oVSAWindow)
        If winProps.iSeriesID = 1 Then
            value = "3"
            rc = value
            AddHistoryLogEntryStandardValueRule(67846, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "3")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 68570 has no condition, so this always returns "2" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case447(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(68570, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Only series 1 windows reach the assembly rules in the helper. Every other series returns an
    ''' empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case435(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim winProps As WindowInfo_WNPV435 = New WindowInfo_WNPV435(oVSAWindow)
        If winProps.iSeriesID = 1 Then
            ' rc is still empty when passed in, so the helper's result is either its own quantity
            ' or empty.
            rc = GetWindowPartValue_Case435_R67820(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Assemblies 126 and 129 are different values, so at most one branch sets rc. Example:
    ''' assembly 126 gives "12" (rule 67770), 129 gives "4" (rule 67821), and 130 returns the
    ''' incoming empty rc.
    ''' </summary>
    Private Function GetWindowPartValue_Case435_R67820(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV435) As String
        Dim value As String = String.Empty
        If AssemblyID = 126 Then   'Z-0010 Window Track PVC: Default Qty to 12
            value = "12"
            rc = value
            AddHistoryLogEntryStandardValueRule(67770, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "12")
        End If  'Z-0010 Window Track PVC: Default Qty to 12
        If AssemblyID = 129 Then   'Z-0048 Sliding Panel Track: Default Qty to 4
            value = "4"
            rc = value
            AddHistoryLogEntryStandardValueRule(67821, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "4")
        End If  'Z-0048 Sliding Panel Track: Default Qty to 4
        Return rc
    End Function

    ''' <summary>
    ''' Rule 67788 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case438(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0020 Clips-Through Frame/Door: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(67788, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 67809 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case409(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0106 Column Enclosure: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(67809, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Starts from an unconditional "1" (rule 67810) and raises it to "2" for series 18 when the
    ''' frame vintage answer matches, logging both rules in that case.
    ''' </summary>
    Private Function GetWindowPartValue_Case410(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        ' Supplies the series ID and the frame vintage answer read below.
        Dim winProps As WindowInfo_WNPV410 = New WindowInfo_WNPV410(oVSAWindow)
        If True Then   'Z-0031 Screen Without Nailing Flange: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(67810, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        ' Puts rule number 81988 and case 410 on oRule before the lookups that take oRule.
        oRule.SetMainProperties(81988, 0, 0, 410, 0, 0)
        ' The series test guards each clause, so the answer is fetched only for series 18.
        ' Example: series 18 with "Insulbar Frame" or "Unanswered" gives "2"; series 18 with any
        ' other answer keeps "1"; series 5 keeps "1" with no lookup. "Unanswered" is matched as
        ' literal text.
        If ((winProps.iSeriesID = 18) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.InputVariable, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.None, "Frame", "Luma Frame Vintage")) = "Insulbar Frame") OrElse
           ((winProps.iSeriesID = 18) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.InputVariable, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.None, "Frame", "Luma Frame Vintage")) = "Unanswered") Then   'X-0088 Full Vinyl Thermo Glass/Insulbar Frames: Default Qty to 2
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(81988, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 67814 has no condition, so this always returns "1" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case439(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0072 Screen Snubber: Default Qty to 1
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(67814, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Only series 1 windows reach the track rule in the helper. Every other series returns an
    ''' empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case440(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim winProps As WindowInfo_WNPV440 = New WindowInfo_WNPV440(oVSAWindow)
        If winProps.iSeriesID = 1 Then
            rc = GetWindowPartValue_Case440_R67823(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Assembly 129 gets "4" under rule 67822. Any other assembly returns the incoming rc, which is
    ''' empty when called from Case440.
    ''' </summary>
    Private Function GetWindowPartValue_Case440_R67823(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV440) As String
        Dim value As String = String.Empty
        If AssemblyID = 129 Then   'Z-0066 Sliding Storm Panel Track (Top & Bot): Default Qty to 4
            value = "4"
            rc = value
            AddHistoryLogEntryStandardValueRule(67822, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "4")
        End If  'Z-0066 Sliding Storm Panel Track (Top & Bot): Default Qty to 4
        Return rc
    End Function

    ''' <summary>
    ''' Rule 67732 has no condition, so this always returns "2" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case429(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-035 Main Frame (No Module Extrusion): Default Qty to 2
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(67732, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 5 and 21 get "1" (rule 69868) and every other series gets "2" (rule 67737). The two
    ''' tests are exact complements, so exactly one rule fires and exactly one history entry is
    ''' written.
    ''' </summary>
    Private Function GetWindowPartValue_Case432(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV432 = New WindowInfo_WNPV432(oVSAWindow)
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21) Then
            value = "1"
            rc = value
            AddHistoryLogEntryStandardValueRule(69868, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "1")
        End If
        If (winProps.iSeriesID <> 5) AndAlso (winProps.iSeriesID <> 21) Then
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(67737, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 1 gets "12" under rule 67739. Any other series returns an empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case431(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV431 = New WindowInfo_WNPV431(oVSAWindow)
        If winProps.iSeriesID = 1 Then
            value = "12"
            rc = value
            AddHistoryLogEntryStandardValueRule(67739, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "12")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 1 and 18 both get "4" under rule 67742. Any other series returns an empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case433(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        Dim winProps As WindowInfo_WNPV433 = New WindowInfo_WNPV433(oVSAWindow)
        If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
            value = "4"
            rc = value
            AddHistoryLogEntryStandardValueRule(67742, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 67759 has no condition, so this always returns "2" and logs it.
    ''' </summary>
    Private Function GetWindowPartValue_Case436(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim sourceWrapping As MIREVELWrapping = Nothing
        Dim sourceVent As AGrilleApp = Nothing
        Dim oVSAWindow As AWindow = SourceWindow

        sourceWrapping = oVSAWindow.ParentWrapping
        sourceVent = oVSAWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule

        With oRule
            .Window = oVSAWindow
            .Wrapping = sourceWrapping
            .GrilleApp = sourceVent
        End With

        Dim value As String = String.Empty
        If True Then   'Z-0029 Exterior Trim: Default Qty to 2
            value = "2"
            rc = value
            AddHistoryLogEntryStandardValueRule(67759, value, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueDefault, BomHistoryTargets.PartQuantityValue, "2")
        End If
        Return rc
    End Function

End Class
