' Computes bill-of-materials instruction values for window assemblies by reading other instruction
' values of the current assembly, applying a fixed chain of numeric adjustments, and recording
' each step in the BOM history log under its rule number. Each adjustment parses the running
' string value and the operand with FormatAsSingle, applies add, subtract or divide, and writes
' the result back with SingleToString. An operand that will not parse replaces the running value.
' A running value that will not parse is kept, unless it is empty, in which case it becomes a
' formatted error from m_sError. Case 176 makes its steps conditional on the door and sidelite
' executive panel answers read through CSRuleVariableValue, which receives the shared oRule after
' it is set up for each rule number.
Imports ZALDETIA.Foundation.Core.Common
Imports ZALDETIA.Foundation.Core.Interfaces
Imports WeltaRia.PKLibrary.ParadigmPlusLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Rule Execution Processors"

#Region "Window Assembly Instruction Value Rules"


#Region "Begin Custom Window Instruction Value Rules (not overridable)"
#End Region


#Region " Get Window Instruction Value (58570 - 58594) "
    ''' <summary>
    ''' Returns the current assembly's Slab Height less 8.875 and less its Noble Panel #1 Cut Out
    ''' Height. The incoming rc is overwritten before it is read, so it never affects the result.
    ''' Example: a slab height of 40 and a cut-out height of 10 give 40 - 8.875 = 31.125, then
    ''' 31.125 - 10 = 21.125 before formatting.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case173_R58573(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV173, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    
        ' Variable declarations
        Dim sReturnValue As String
        ' fValue holds the running value and fValue2 the operand of each step; both are reused by
        ' every step below.
        Dim fValue As Single
        Dim fValue2 As Single

    
        ' Variable definitions
        sReturnValue = String.Empty
        fValue = 0.0
        fValue2 = 0.0
       
            'Custom rule goes here
            If (True) Then '(nodecount:1) (1)
                sReturnValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Height")

                rc = sReturnValue            'reassignment here relates to the standard value rule that follows - "8.875" at 58570
                AddHistoryLogEntryVirtualFunctionRule(58569, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LookupOtherAssembly, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", oAttributes.OtherAssemblyName, oAttributes.OtherInstructionName)

            
                'Mod to value to account for finished edge on price bar in slab cutout.
                'now value = value - 8.875 at 58570
                sReturnValue = "8.875"
                ' Subtracts only when both sides parse. When rc does not parse, a non-empty string
                ' such as a lookup's raw text is passed through unchanged, and only an empty rc is
                ' replaced by the error for rule 58570.
                If FormatAsSingle(rc, fValue) Then
                    If FormatAsSingle(sReturnValue, fValue2) Then
                        fValue -= fValue2
                        rc = SingleToString(fValue)
                    Else
                        rc = sReturnValue
                    End If
                Else
                    If rc.Length = 0 Then
                        rc = String.Format(m_sError, "58570", "subtract from")
                    End If
                End If
            ' Logged whether or not the subtraction succeeded, so the history records whatever rc
            ' ended with, error text included.
            AddHistoryLogEntryStandardValueRule(58570, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, "8.875")
                'LEncompass variable that NP#1 height can be set from
                sReturnValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Height")
                ' Same pattern for rule 58571. A non-numeric cut-out height becomes the result in
                ' place of the difference, and an error left by 58570 does not parse and so
                ' survives this step.
                If FormatAsSingle(rc, fValue) Then
                    If FormatAsSingle(sReturnValue, fValue2) Then
                        fValue -= fValue2
                        rc = SingleToString(fValue)
                    Else
                        rc = sReturnValue
                    End If
                Else
                    If rc.Length = 0 Then
                        rc = String.Format(m_sError, "58571", "subtract from")
                    End If
                End If
                AddHistoryLogEntryVirtualFunctionRule(58571, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", oAttributes.OtherAssemblyName, oAttributes.OtherInstructionName)

            End If

    
        ' Returns rc, not sReturnValue, which at this point still holds the looked-up cut-out
        ' height.
        Return rc

    End Function
    ''' <summary>
    ''' Returns the current assembly's Noble Panel #1 Cut Out Width unchanged and logs it as rule
    ''' 58577, with the assembly and instruction names passed as literals.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case174(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    
        ' Variable declarations
        Dim sReturnValue As String
        Dim oRule As BOMRule
        'place holders
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        'populater
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' SourceWindow is dereferenced here without a check, so callers must not pass Nothing.
        oRule = New BOMRule With {.Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp}

    
        ' Variable definitions
        sReturnValue = String.Empty


        Dim otherAssemblyValue As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            'Custom rule goes here
            If (True) Then '(nodecount:1) (1)
                otherAssemblyValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Width")
                sReturnValue = otherAssemblyValue
                AddHistoryLogEntryVirtualFunctionRule(58577, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LookupOtherAssembly, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Cut Out Width")
            End If
    
        Return sReturnValue

    End Function

    ''' <summary>
    ''' Same as case 174 but returns the Noble Panel #1 Cut Out Height, logged as rule 58966.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case175(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    
        ' Variable declarations
        Dim sReturnValue As String
        Dim oRule As BOMRule
        'place holders
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        'populater
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule With {.Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp}

    
        ' Variable definitions
        sReturnValue = String.Empty

        Dim otherAssemblyValue As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            'Custom rule goes here
            If (True) Then '(nodecount:1) (1)
                otherAssemblyValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Height")
                sReturnValue = otherAssemblyValue
                AddHistoryLogEntryVirtualFunctionRule(58966, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LookupOtherAssembly, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Cut Out Height")
            
            
            End If
    
        Return sReturnValue

    End Function

    ''' <summary>
    ''' Starts from the current assembly's KVAL.1.61.10 value, applies up to three panel-dependent
    ''' adjustments, then always halves the result. Example: with a value of 50 and a door answer of
    ''' NP8, rule 58579 gives 27, rule 58580 gives 29, rule 59071 is skipped, and rule 58582 halves
    ''' the result to 14.5.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case176(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    
        ' Variable declarations
        Dim sReturnValue As String
        Dim oRule As BOMRule
        'place holders
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        'populater
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule With {.Window = oWindow, .Wrapping = oWrapping, .GrilleApp = oGrilleApp}

    
        ' Variable definitions
        sReturnValue = String.Empty
        Dim fValue As Single = 0.0
        Dim fValue2 As Single = 0.0

        ' Supplies the door and sidelite executive panel answers that the conditions below pass to
        ' CSRuleVariableValue.
        Dim windowInfo As New WindowInfo_WNAIV176(oWindow)

        Dim otherAssemblyValue As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then '(nodecount:1) (1)
            otherAssemblyValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "KVAL.1.61.10")
            sReturnValue = otherAssemblyValue
            AddHistoryLogEntryVirtualFunctionRule(58578, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LookupOtherAssembly, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", oAttributes.OtherAssemblyName, oAttributes.OtherInstructionName)
        End If
    

    ' 58579
    oRule.SetMainProperties(58579, 0, 176, 0, 0, 0)
    ' Matches NP anywhere in either the door or the sidelite answer, ignoring case. The
    ' IsNullOrEmpty test comes first, so AndAlso short-circuits and IndexOf is never called on
    ' Nothing.
    If (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Window, "Door Panel", "Executive Panel"))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Window, "Door Panel", "Executive Panel")).IndexOf("NP", StringComparison.InvariantCultureIgnoreCase) >= 0) _
                OrElse (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Executive Panel"))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Executive Panel")).IndexOf("NP", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
        otherAssemblyValue = "23"
        ' An empty lookup result becomes the error text for 58579, and that text then passes
        ' through every later step because it never parses.
        If FormatAsSingle(sReturnValue, fValue) Then
            If FormatAsSingle(otherAssemblyValue, fValue2) Then
                fValue -= fValue2
                sReturnValue = SingleToString(fValue)
            Else
                sReturnValue = otherAssemblyValue
            End If
        Else
            If sReturnValue.Length = 0 Then
                sReturnValue = String.Format(m_sError, "58579", "subtract from")
            End If
        End If
        ' Logged only when the condition holds, so an unmatched rule leaves no history entry.
        AddHistoryLogEntryStandardValueRule(58579, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, "23")
    End If

    ' 58580
    oRule.SetMainProperties(58580, 0, 176, 0, 0, 0)
    ' Compares with = rather than IndexOf, so only an answer that is exactly NP8 qualifies. That
    ' comparison is case-sensitive unless Option Compare Text is in effect. Any answer that meets
    ' this also met 58579, so the two rules together change the value by -21.
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Window, "Door Panel", "Executive Panel")) = "NP8" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Executive Panel")) = "NP8" Then
        otherAssemblyValue = "2"
        If FormatAsSingle(sReturnValue, fValue) Then
            If FormatAsSingle(otherAssemblyValue, fValue2) Then
                fValue += fValue2
                sReturnValue = SingleToString(fValue)
            Else
                sReturnValue = otherAssemblyValue
            End If
        Else
            If sReturnValue.Length = 0 Then
                sReturnValue = String.Format(m_sError, "58580", "add to")
            End If
        End If
        AddHistoryLogEntryStandardValueRule(58580, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "2")
    End If

    ' 59071
    oRule.SetMainProperties(59071, 0, 176, 0, 0, 0)
    ' Checks only the sidelite answer, for NS anywhere in it. When it matches, the Noble Panel #1
    ' Cut Out Width is looked up and subtracted, and a non-numeric width replaces the running
    ' value.
    If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Executive Panel"))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, windowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Executive Panel")).IndexOf("NS", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
        otherAssemblyValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Cut Out Width")

        If FormatAsSingle(sReturnValue, fValue) Then
            If FormatAsSingle(otherAssemblyValue, fValue2) Then
                fValue -= fValue2
                sReturnValue = SingleToString(fValue)
            Else
                sReturnValue = otherAssemblyValue
            End If
        Else
            If sReturnValue.Length = 0 Then
                sReturnValue = String.Format(m_sError, "59071", "subtract from")
            End If
        End If
        AddHistoryLogEntryVirtualFunctionRule(59071, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", oAttributes.OtherAssemblyName, oAttributes.OtherInstructionName)
    End If


    ' Custom rule goes here
    If (True) Then '(nodecount:1) (1)
        ' The final halving always runs. The divisor is the constant 2, so the step never divides
        ' by zero.
        otherAssemblyValue = "2"


            If FormatAsSingle(sReturnValue, fValue) Then
                If FormatAsSingle(otherAssemblyValue, fValue2) Then
                    fValue /= fValue2
                    sReturnValue = SingleToString(fValue)
                Else
                    sReturnValue = otherAssemblyValue
                End If
            Else
                If sReturnValue.Length = 0 Then
                    sReturnValue = String.Format(m_sError, "58582", "divide by")
                End If
            End If
        AddHistoryLogEntryStandardValueRule(58582, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.InstructionValue, "2")
    End If

    'Return value
    Return sReturnValue

    End Function
#End Region

    
#End Region


#Region "Window Assembly Formula Variable Value Rules"
#Region "Formula Variable value rules"

#End Region
#End Region

#End Region


End Class
