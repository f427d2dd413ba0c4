' Supplies per-case value rules for a bill-of-materials partial class, one function per case
' number. Each function takes a window, an assembly ID and a part ID and returns the part's value
' as a string. Every function first builds a BOMRule context from the window, its parent wrapping
' and its grille app. It then applies its rules from top to bottom: an unconditional fixed value,
' a custom routine followed by a division, or conditions on product type and the operating-panel
' answer. A later matching rule overwrites the earlier result, and each assignment writes a
' history entry keyed by its rule number.
Imports System.Data.OleDb '10/8/2008 TIR276
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials ' DELETE THIS LINE TO CREATE NEW BOM SCRIPT
#Region "GetWindowPartValue RuleScripts"
#Region "GetWindowPartValue"
    ''' <summary>
    ''' Always returns "2". SourceWindow must not be Nothing, because its ParentWrapping and
    ''' Grilleapp are read at once and a Nothing window would throw before any rule runs.
    ''' </summary>
    Private Function GetWindowPartValue_Case468(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        ' The rule context holds the window, wrapping and grille app together. Functions that test
        ' conditions hand it to CSRuleVariableValue. In this case it is filled but never read.
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        ' The block always runs, so the value is unconditional. The result starts as String.Empty,
        ' and that empty value is returned only when no block assigns it.
        If True Then
            sValue = "2"
            sResult = sValue
            ' Logs rule 68891 as a SetValue action on the BOM target. The call passes both the
            ' resulting value and the rule's literal text, and these are the same here.
            AddHistoryLogEntryStandardValueRule(68891, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68893.
    ''' </summary>
    Private Function GetWindowPartValue_Case469(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68893, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Runs the custom routine "GETCURRENTAINST633" for this window and assembly, then divides its
    ''' numeric result by 12. For example, a routine result of "24" becomes 2, formatted by
    ''' SingleToString.
    ''' </summary>
    Private Function GetWindowPartValue_Case470(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        Dim ValueA As Single = 0
        Dim ValueB As Single = 0
        ' The routine attributes are built from the original SourceWindow and the AssemblyID, so
        ' the custom routine sees the same window and assembly as the rule.
        Dim routineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) '10/23/2008 TIR 276
        If True Then
            ' The raw routine output becomes the provisional result and is logged under rule 74313
            ' before the division, so the history keeps the value as it was before dividing.
            sValue = CustomBOMValue("GETCURRENTAINST633", New CustomBOMValueParam(routineAttributes)) '10/23/2008 TIR 276
            sResult = sValue
            AddHistoryLogEntryCustomFunctionRule(74313, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "GETCURRENTAINST633") '10/23/2008 TIR 276
            ' sValue is reused as the divisor text. From here on it no longer holds the routine
            ' output.
            sValue = "12"
            ' FormatAsSingle reports through its return value whether the text parsed, and fills
            ' ValueA through the ByRef argument. Only when both operands parse does the division
            ' run.
            If FormatAsSingle(sResult, ValueA) Then
                If FormatAsSingle(sValue, ValueB) Then
                    ValueA /= ValueB
                    sResult = SingleToString(ValueA)
                Else
                    ' If the divisor text cannot be parsed, the result becomes the divisor text
                    ' itself, "12", rather than a quotient.
                    sResult = sValue
                End If
            Else
                ' A non-numeric result is passed through unchanged unless it is empty. An empty
                ' routine result is replaced by the m_sError template filled with the rule number
                ' "74314" and the operation "divide by".
                If sResult.Length = 0 Then
                    sResult = String.Format(m_sError, "74314", "divide by")
                End If : End If
            ' The division rule is logged whatever the outcome, so the history records a
            ' DivideValue entry even when the result is the error text or a pass-through.
            AddHistoryLogEntryStandardValueRule(74314, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.DivideValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "12")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Performs the same routine-then-divide-by-12 computation as case 470. Here the routine output
    ''' is logged under rule 68922 and the division under 74312.
    ''' </summary>
    Private Function GetWindowPartValue_Case471(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        Dim ValueA As Single = 0
        Dim ValueB As Single = 0
        Dim routineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) '10/23/2008 TIR 276
        If True Then
            sValue = CustomBOMValue("GETCURRENTAINST633", New CustomBOMValueParam(routineAttributes)) '10/23/2008 TIR 276
            sResult = sValue
            ' This rule number, 68922, differs from the one used in the division's error text and
            ' log entry (74312). Keep the two in step with their own rules when editing.
            AddHistoryLogEntryCustomFunctionRule(68922, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "GETCURRENTAINST633") '10/23/2008 TIR 276
            sValue = "12"
            ' Numeric routine output is divided by 12, so "6" yields 0.5. Empty output becomes the
            ' formatted error text, and other non-numeric output is returned unchanged.
            If FormatAsSingle(sResult, ValueA) Then
                If FormatAsSingle(sValue, ValueB) Then
                    ValueA /= ValueB
                    sResult = SingleToString(ValueA)
                Else
                    sResult = sValue
                End If
            Else
                If sResult.Length = 0 Then
                    sResult = String.Format(m_sError, "74312", "divide by")
                End If
            End If
            ' The division step is logged under 74312, which matches the number placed in the
            ' error text above.
            AddHistoryLogEntryStandardValueRule(74312, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.DivideValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "12")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68930.
    ''' </summary>
    Private Function GetWindowPartValue_Case473(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68930, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68931.
    ''' </summary>
    Private Function GetWindowPartValue_Case472(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68931, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns ".1" exactly as written. The string is not parsed or normalised, so callers
    ''' receive the leading-dot form.
    ''' </summary>
    Private Function GetWindowPartValue_Case460(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = ".1"
            sResult = sValue
            ' The logged rule text is also ".1", so the history shows the same string the caller
            ' gets.
            AddHistoryLogEntryStandardValueRule(68672, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, ".1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "2" and logs it under rule 68707.
    ''' </summary>
    Private Function GetWindowPartValue_Case461(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "2"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68707, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68708.
    ''' </summary>
    Private Function GetWindowPartValue_Case462(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68708, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68709.
    ''' </summary>
    Private Function GetWindowPartValue_Case463(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68709, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68886.
    ''' </summary>
    Private Function GetWindowPartValue_Case466(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68886, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68887.
    ''' </summary>
    Private Function GetWindowPartValue_Case467(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68887, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68608.
    ''' </summary>
    Private Function GetWindowPartValue_Case456(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68608, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Starts from "1" and switches to "2" for curtain-wall units or for a centre operating panel
    ''' on either side. Any other product type with any other answer keeps "1".
    ''' </summary>
    Private Function GetWindowPartValue_Case452(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        ' Built once from the window, this object supplies the base product type and the
        ' operating-panel answer that the condition below reads.
        Dim WNPV452 As New WindowInfo_WNPV452(Win)
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68609, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        ' The rule context is given rule number 86298 before its condition is evaluated, so it
        ' carries the same number that the matching branch logs.
        ruleBOM.SetMainProperties(86298, 0, 0, 452, 0, 0) 'TIR 438 12/9/2010
        ' OrElse short-circuits from left to right. A curtain-wall unit returns "2" without
        ' calling CSRuleVariableValue. Otherwise the answer is looked up, once for "Center Panel
        ' Operating Left" and, if that fails, again for "Right".
        If ( _
            WNPV452.iBasePType = ProductTypes.ptCurtainWall OrElse _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV452.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV452.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" _
            ) Then
            sValue = "2"
            sResult = sValue
            ' Because this assignment comes after the default, a match both overwrites the "1" and
            ' adds a second history entry. The history then shows 68609 followed by 86298.
            AddHistoryLogEntryStandardValueRule(86298, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Starts from "1". Two later rules, 86299 and 88099, can each raise it to "2", so the result
    ''' is "2" if either matches and "1" otherwise.
    ''' </summary>
    Private Function GetWindowPartValue_Case453(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        Dim WNPV453 As New WindowInfo_WNPV453(Win)
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68611, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        ' Rule 86299 matches only the exact answer "Left & Right Operating Panels". The comparison
        ' is a plain string equality, so any change in wording or case would no longer match.
        ruleBOM.SetMainProperties(86299, 0, 0, 453, 0, 0) 'TIR 438 12/9/2010
        If ( _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV453.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" _
            ) Then
            sValue = "2"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(86299, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        ' The context is reset to rule 88099 before the second condition, so that lookup is
        ' attributed to its own rule number rather than to 86299.
        ruleBOM.SetMainProperties(88099, 0, 0, 453, 0, 0) 'TIR 438 12/9/2010
        ' Matches either of the 3LITE left or right operating-panel answers. Since the answers
        ' differ from the 86299 text, at most one of the two rules fires for a single answer.
        If ( _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV453.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" OrElse _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV453.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
            ) Then
            sValue = "2"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(88099, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Always returns "1" and logs it under rule 68613.
    ''' </summary>
    Private Function GetWindowPartValue_Case457(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68613, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Has no default value, so the result is an empty string unless one of the two rules matches.
    ''' </summary>
    Private Function GetWindowPartValue_Case458(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        Dim WNPV458 As New WindowInfo_WNPV458(Win)
        ' The rule context is set to 86158 for the first condition, and is later reset to 86159
        ' before the second.
        ruleBOM.SetMainProperties(86158, 0, 0, 458, 0, 0) 'TIR 438 12/9/2010
        ' AndAlso binds tighter than OrElse, so the test reads: freestanding, or sliding door with
        ' "Center Panel Operating Left", or sliding door with "Center Panel Operating Right". For
        ' example, a sliding door with a centre panel operating right gives "1".
        If ( _
            WNPV458.iBasePType = ProductTypes.ptFreestanding OrElse _
            WNPV458.iBasePType = ProductTypes.ptSlidingDoor AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV458.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse _
            WNPV458.iBasePType = ProductTypes.ptSlidingDoor AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV458.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" _
            ) Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(86158, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        ruleBOM.SetMainProperties(86159, 0, 0, 458, 0, 0) 'TIR 438 12/9/2010
        ' By the same precedence, this test reads: a sliding door whose answer is neither
        ' centre-panel value, or a curtain wall. For example, a sliding door answered "Left &
        ' Right Operating Panels" gives "2".
        If ( _
            WNPV458.iBasePType = ProductTypes.ptSlidingDoor AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV458.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV458.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" OrElse _
            WNPV458.iBasePType = ProductTypes.ptCurtainWall _
            ) Then
            ' For a sliding door the two conditions are complementary, so exactly one of them
            ' matches. A product type that is neither freestanding, sliding door nor curtain wall
            ' leaves the empty result.
            sValue = "2"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(86159, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Mirrors case 458 with the sliding-door values swapped. There is no default, so an empty
    ''' string is returned when neither rule matches.
    ''' </summary>
    Private Function GetWindowPartValue_Case459(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        Dim WNPV459 As New WindowInfo_WNPV459(Win)
        ruleBOM.SetMainProperties(86156, 0, 0, 459, 0, 0) 'TIR 438 12/9/2010
        ' Reads as: freestanding, or a sliding door whose answer is neither "Center Panel
        ' Operating Left" nor "Right". The second lookup is skipped when the first answer already
        ' equals the left value.
        If ( _
            WNPV459.iBasePType = ProductTypes.ptFreestanding OrElse _
            WNPV459.iBasePType = ProductTypes.ptSlidingDoor AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV459.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV459.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" _
            ) Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(86156, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        ruleBOM.SetMainProperties(86154, 0, 0, 459, 0, 0) 'TIR 438 12/9/2010
        ' Reads as: a sliding door with a centre panel operating left or right, or a curtain wall.
        ' For example, a centre panel operating left gives "2", whereas the same answer in case
        ' 458 gives "1".
        If ( _
            WNPV459.iBasePType = ProductTypes.ptSlidingDoor AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV459.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse _
            WNPV459.iBasePType = ProductTypes.ptSlidingDoor AndAlso _
            CSRuleVariableValue(ruleBOM, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Question, WNPV459.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" OrElse _
            WNPV459.iBasePType = ProductTypes.ptCurtainWall _
            ) Then
            sValue = "2"
            sResult = sValue
            ' For sliding doors exactly one of the two conditions holds, so the "1" and "2"
            ' results do not both get logged for the same window.
            AddHistoryLogEntryStandardValueRule(86154, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
    ''' <summary>
    ''' Starts from "1" and returns "2" only for assembly 195 when the window's base product type is
    ''' a sliding door.
    ''' </summary>
    Private Function GetWindowPartValue_Case449(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim Win As WeltaRia.AWindow = SourceWindow
        Dim Wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Wrap = Win.ParentWrapping '3/29/2011 TIR 438
        GrilleApp = Win.Grilleapp
        Dim ruleBOM As New NonCS_BillOfMaterials.BOMRule
        ruleBOM.Window = Win
        ruleBOM.Wrapping = Wrap
        ruleBOM.GrilleApp = GrilleApp
        Dim sValue As String = String.Empty
        ' This window-info object is read only for its base product type, in the assembly
        ' condition below.
        Dim iNPV449 As New WindowInfo_WNPV449(Win)
        If True Then
            sValue = "1"
            sResult = sValue
            AddHistoryLogEntryStandardValueRule(68571, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "1")
        End If
        ' The assembly number is compared before the product type, so for any other assembly the
        ' product type is never consulted and the result stays "1".
        If AssemblyID = 195 AndAlso _
        iNPV449.iBasePType = ProductTypes.ptSlidingDoor _
        Then
            sValue = "2"
            sResult = sValue
            ' A match logs rule 68593 after the default's 68571, so the history shows the default
            ' value being overridden.
            AddHistoryLogEntryStandardValueRule(68593, sResult, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.BOM, "2")
        End If
        Return sResult
    End Function
#End Region
#End Region

End Class
