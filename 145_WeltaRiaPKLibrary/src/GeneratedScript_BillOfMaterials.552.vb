' Works out bill-of-materials quantity strings for window parts. Each GetWindowPartValue_CaseNNN
' function wraps the source window, its parent wrapping and its grille app in a BOMRule, then
' assigns a quantity. Some assign a fixed value, some check question answers through
' CSRuleVariableValue, and some do arithmetic on a window dimension. Every assignment is followed
' by a history log entry with a rule number, the current value, an action and a target, so the
' route to the final quantity can be traced. A function returns the last value it assigned, or an
' empty string if nothing was assigned. Option Strict Off allows implicit narrowing conversions
' and late binding across these members.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMProcedureTypes

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	''' <summary>
	''' Quantity for case 198. It starts at "1". For assemblies 79 and 124 only, when the transom
	''' frame material answer is "Welded PVC", that value is replaced by the width-based figure from
	''' GetWindowPartValue_Case198_R82562.
	''' </summary>
	Private Function GetWindowPartValue_Case198(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		Dim oAttributes As BOMLookupRoutineAttributes
		' Per-window holder for the question answers that this case's rule conditions read, such
		' as the transom frame material.
		Dim oWinVars As WindowInfo_WNPV198
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		' Reads properties of SourceWindow straight away, so the window must not be Nothing; the
		' language raises a null reference error here otherwise.
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		' The rule object is passed to CSRuleVariableValue and to the rule helper, so window,
		' wrapping and grille app are set on it before any condition is checked.
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		oWinVars = New WindowInfo_WNPV198(oWindow)
		' Lookup attributes are built from the window and assembly; the helper uses them to fetch
		' dimensions by name.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		
		' This block always runs, so a default quantity of "1" exists before the conditional rule
		' can replace it.
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			' Records rule 14134 setting the quantity to "1". The -1 arguments are passed
			' unchanged in the slots next to AssemblyID and PartID.
			AddHistoryLogEntryStandardValueRule(14134, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		' Rule number 82562 is put on the rule object before its condition is evaluated; the same
		' number names the helper that runs when the condition holds.
		oRule.SetMainProperties(82562, 0)
		' AndAlso short-circuits, so CSRuleVariableValue is only called for assembly 79 or 124.
		' Both branches compare the same answer against the exact text "Welded PVC", and any other
		' assembly keeps "1".
		If (AssemblyID = 79 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Welded PVC") OrElse (AssemblyID = 124 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Welded PVC") Then
			
			' The running value goes in as rc, and the helper's result replaces it completely.
			lValue = GetWindowPartValue_Case198_R82562(AssemblyID, PartID, lValue, oRule, oWinVars, oAttributes)
			
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Computes Frame Width divided by 192, then multiplied by 1.1 and rounded upward at a step of
	''' 0.01. For example, a width of 240 gives 240 / 192 = 1.25, then 1.25 * 1.1 = 1.375, which
	''' rounds up to 1.38. The incoming rc is not used in the calculation, because the dimension
	''' overwrites it.
	''' </summary>
	Private Function GetWindowPartValue_Case198_R82562(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV198, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim s1 As String = String.Empty
		' Scratch numbers: num1 holds the running value once parsed, and num2 holds the current
		' operand.
		Dim num1 As Single = 0F
		Dim num2 As Single = 0F
		
		If (True) Then
			
	        'www.dimension
            s1 = GetWindowDimensionValue(oAttributes, "Frame Width")
            ' The dimension text becomes the running value. Whatever the caller passed in,
            ' including the "1" default, is discarded here.
            rc = s1
            ' The raw dimension is logged before any arithmetic, so the history shows the input to
            ' the division.
            AddHistoryLogEntryVirtualFunctionRule(82561, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.GetValue, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Width")
            'Divide By 192 and 

            s1 = "192"

            ' FormatAsSingle is used as a success test; when it succeeds, num1 holds the parsed
            ' running value for the division below.
            If FormatAsSingle(rc, num1) Then
                If FormatAsSingle(s1, num2) Then
                    num1 = num1 / num2
                    rc = SingleToString(num1)
                Else
                    ' If the operand text cannot be parsed, the running value becomes that operand
                    ' text rather than a number.
                    rc = s1
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(m_sError, "82563", "divide by")
            End If

            ' The divide step is logged with its operand, even when the value is an error string
            ' or was passed through unchanged.
            AddHistoryLogEntryStandardValueRule(82563, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.Quantity, s1)
            'and Multiply By 1.1
            s1 = "1.1"

            ' If the divide step left an error string or other non-numeric text, parsing fails
            ' again here. Because that text is not empty, it reaches the return unchanged.
            If FormatAsSingle(rc, num1) Then
                If FormatAsSingle(s1, num2) Then
                    num1 = num1 * num2
                    ' Rounding happens only after the multiplication. The quotient from the divide
                    ' step is not rounded, so 1.25 reaches this line at full precision.
                    num1 = Round(num1, 0.01, RoundingDirections.Up)
                    rc = SingleToString(num1)
                Else
                    rc = s1
                End If
            ElseIf (rc.Length = 0) Then
                ' This error is only reached when the running value is still empty, which means
                ' both the dimension and the divide step produced nothing.
                rc = String.Format(m_sError, "82564", "multiply by")
            End If

            ' The multiply step is logged with the final rounded value and its operand "1.1".
            AddHistoryLogEntryStandardValueRule(82564, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MultiplyBy, BomHistoryTargets.Quantity, s1)
           
		End If
        Return rc
        
		
	End Function
    ''' <summary>
    ''' Quantity for case 156: a fixed "1" with no conditions, recorded under rule 51517.
    ''' </summary>
    Private Function GetWindowPartValue_Case156(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		' This block always runs, so the function never returns an empty string.
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(51517, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 158, taken from the door knocker quantity answer: "1 (Operating Panel)"
	''' gives 1, "2 (Both Panels)" gives 2, "3" gives 3 and "4" gives 4. There is no default, so any
	''' other answer returns an empty string.
	''' </summary>
	Private Function GetWindowPartValue_Case158(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		Dim oWinVars As WindowInfo_WNPV158
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		' Holds the answers read by all four door knocker checks below.
		oWinVars = New WindowInfo_WNPV158(oWindow)
		
		' Before each check, the rule number is set on the rule object. These calls pass four
		' arguments, and the last one equals the case number 158.
		oRule.SetMainProperties(50317, 0, 0, 158)
		' Each check compares the answer against exact literal text, so a label that differs by
		' even one character matches nothing.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_DoorKnockerQuantityAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Hardware_DoorKnockerQuantityAnswer, RuleSections.Hardware, "Hardware", "Door Knocker Quantity")) = "1 (Operating Panel)") Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50317, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		' These are separate If blocks rather than ElseIf, so every check runs and the last one
		' that matches decides the value.
		oRule.SetMainProperties(53051, 0, 0, 158)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_DoorKnockerQuantityAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Hardware_DoorKnockerQuantityAnswer, RuleSections.Hardware, "Hardware", "Door Knocker Quantity")) = "2 (Both Panels)") Then
			'Set Value to 2
			'RULE: Template Rule
            sValue = "2"
            lValue = sValue
			' Rule 53051 sets the quantity to "2" for the both-panels answer.
			AddHistoryLogEntryStandardValueRule(53051, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "2")
		End If
		
		oRule.SetMainProperties(53052, 0, 0, 158)
		' The plain-number answers "3" and "4" are matched as text, not parsed as numbers.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_DoorKnockerQuantityAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Hardware_DoorKnockerQuantityAnswer, RuleSections.Hardware, "Hardware", "Door Knocker Quantity")) = "3") Then
			'Set Value to 3
			'RULE: Template Rule
            sValue = "3"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(53052, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "3")
		End If
		
		oRule.SetMainProperties(53053, 0, 0, 158)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_DoorKnockerQuantityAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Hardware_DoorKnockerQuantityAnswer, RuleSections.Hardware, "Hardware", "Door Knocker Quantity")) = "4") Then
			'Set Value to 4
			'RULE: Template Rule
            sValue = "4"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(53053, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "4")
		End If
		
		' Returns "1" to "4" when an answer matched, otherwise the empty string from the start of
		' the function.
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 179: a fixed "1", recorded under rule 48705.
	''' </summary>
	Private Function GetWindowPartValue_Case179(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(48705, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 182: a fixed "2", recorded under rule 50312.
	''' </summary>
	Private Function GetWindowPartValue_Case182(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 2
			'RULE: Template Rule
            sValue = "2"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50312, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "2")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 184: a fixed "2", recorded under rule 50314.
	''' </summary>
	Private Function GetWindowPartValue_Case184(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 2
			'RULE: Template Rule
            sValue = "2"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50314, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "2")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 187: a fixed "2", recorded under rule 50968.
	''' </summary>
	Private Function GetWindowPartValue_Case187(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 2
			'RULE: Template Rule
            sValue = "2"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50968, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "2")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 142: a fixed "1", recorded under rule 50966.
	''' </summary>
	Private Function GetWindowPartValue_Case142(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
        If (True) Then
            'Set Value to 1
            'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50966, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 143: a fixed "1", recorded under rule 50967.
	''' </summary>
	Private Function GetWindowPartValue_Case143(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50967, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 144: a fixed "1", recorded under rule 51508.
	''' </summary>
	Private Function GetWindowPartValue_Case144(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(51508, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 148: a fixed "1", recorded under rule 14159.
	''' </summary>
	Private Function GetWindowPartValue_Case148(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(14159, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 150: a fixed "1", recorded under rule 48707.
	''' </summary>
	Private Function GetWindowPartValue_Case150(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(48707, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 155: a fixed "1", recorded under rule 48262.
	''' </summary>
	Private Function GetWindowPartValue_Case155(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(48262, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 111: a fixed "1", recorded under rule 50319.
	''' </summary>
	Private Function GetWindowPartValue_Case111(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50319, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 115: a fixed "1", recorded under rule 53006.
	''' </summary>
	Private Function GetWindowPartValue_Case115(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(53006, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 128: Frame Height rounded to the nearest 1, then halved with no further
	''' rounding. For example, 59.6 becomes 60 and then 30, while 61 stays 61 and becomes 30.5, so
	''' the result can be fractional.
	''' </summary>
	Private Function GetWindowPartValue_Case128(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		Dim oAttributes As BOMLookupRoutineAttributes
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		' These single-precision variables carry the parsed height and the divisor.
		Dim dblValue1 As Single = 0.0F
		Dim dblValue2 As Single = 0.0F
		
		' Lookup attributes are needed so that GetWindowDimensionValue can find the height by name
		' for this window and assembly.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		
		If (True) Then
			'www.dimension
			sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
			lValue = sValue
			' Rounding to the nearest whole unit is only applied when the height text parses.
			' Otherwise the raw text goes on to the divide step.
			If FormatAsSingle(lValue, dblValue1) Then
				lValue = SingleToString(Round(dblValue1, 1.0F, RoundingDirections.Closest))
			End If
			' The log records the value after rounding, not the raw dimension.
			AddHistoryLogEntryVirtualFunctionRule(51818, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.GetValue, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Height")
			
			'Divide By 2
			sValue = "2"
			' If the height is empty, this branch fails and the empty check below replaces it with
			' an error for rule 51820. Non-numeric text that is not empty is returned as it is.
			If FormatAsSingle(lValue, dblValue1) Then
				If FormatAsSingle(sValue, dblValue2) Then
					dblValue1 = dblValue1 / dblValue2
					lValue = SingleToString(dblValue1)
				Else
					lValue = sValue
				End If
			ElseIf lValue.Length = 0 Then 
				lValue = String.Format(m_sError, "51820", "divide by")
			End If
            ' Logs the literal "2" as the operand, which matches the value parsed above.
            AddHistoryLogEntryStandardValueRule(51820, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.Quantity, "2")
					
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 129: a fixed "2", recorded under rule 50313.
	''' </summary>
	Private Function GetWindowPartValue_Case129(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 2
			'RULE: Template Rule
            sValue = "2"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50313, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "2")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 133: a fixed "2", recorded under rule 50311.
	''' </summary>
	Private Function GetWindowPartValue_Case133(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		If (True) Then
			'Set Value to 2
			'RULE: Template Rule
            sValue = "2"
            lValue = sValue
			AddHistoryLogEntryStandardValueRule(50311, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "2")
		End If
		
		Return lValue
		
	End Function
	''' <summary>
	''' Quantity for case 141. It starts at "1", then two optional rule helpers may apply in order.
	''' An outswing butt sill triggers GetWindowPartValue_Case141_R79956, and assembly 14 triggers
	''' GetWindowPartValue_Case141_R79965.
	''' </summary>
	Private Function GetWindowPartValue_Case141(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		
		Dim lValue As String
		Dim oWindow As WeltaRia.AWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		Dim oWinVars As WindowInfo_WNPV141
		Dim oAttributes As BOMLookupRoutineAttributes
		
		lValue = String.Empty
		oWindow = SourceWindow
		oWrapping = Nothing
		oGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		
		'Create the Rule Object.
		oRule = New BOMRule()
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp
		
		Dim sValue As String = String.Empty
		
		' The window answers and lookup attributes are built once and shared by both rule helpers.
		oWinVars = New WindowInfo_WNPV141(oWindow)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		
		If (True) Then
			'Set Value to 1
			'RULE: Template Rule
            sValue = "1"
            lValue = sValue
			' Rule 14137 sets the default "1" before either conditional helper runs.
			AddHistoryLogEntryStandardValueRule(14137, lValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.Quantity, "1")
		End If
		
		' Rule 79956 is set on the rule object before the sill type answer is evaluated.
		oRule.SetMainProperties(79956, 0)
		' Matches the sill type answer exactly against "Outswing Butt Sill".
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionValue, oWinVars.QV2_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Outswing Butt Sill") Then
			
			' The helper gets the running value and returns the replacement.
			lValue = GetWindowPartValue_Case141_R79956(AssemblyID, PartID, lValue, oRule, oWinVars, oAttributes)
			
		End If
		
		' No SetMainProperties call comes before this check, so the rule object still carries
		' 79956 from the earlier step when it is passed to this helper.
		If (AssemblyID = 14) Then
			
			' This runs after the sill rule, so for assembly 14 with an outswing butt sill, it
			' receives the output of that first helper rather than the default.
			lValue = GetWindowPartValue_Case141_R79965(AssemblyID, PartID, lValue, oRule, oWinVars, oAttributes)
			
		End If
		
		Return lValue
		
	End Function
	
End Class
