' Computes script-version-15 window part instruction values for four instructions, one private
' function each. Each function takes the incoming result rc and runs a fixed series of rules in
' source order. A rule's test is on PartID, AssemblyID, the window series ID or the grille value
' iGAI, and each rule that matches replaces or adjusts rc and writes a history entry with its rule
' number and the new rc. Because rules run one after another, a later rule that matches the same
' part overwrites an earlier value, or does arithmetic on the value an earlier lookup produced.
' Numeric rules parse rc and a constant with FormatAsSingle, combine them as Single and format the
' result back with SingleToString.
Option Strict Off
Option Explicit On

Imports WeltaRiaInterface
Imports WeltaRia40Interface
Imports WeltaRia50Interface
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataAccess50Interface
Imports ZALDETIA.DataAccess51Interface
Imports ZALDETIA.DataAccess60Interface
Imports System.Data.OleDb
Imports PKLib.PKLib50.DACo
Imports PKLib.PKLib50.CommonRules
Imports ZALDETIA.BusinessLayerProxies

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Fills rc mostly with a length read from another instruction of the current assembly, chosen
    ''' by PartID. For part 353, and for part 362, in series 18 only, a fixed amount is then taken
    ''' off the value just read. For part 363 in series 1, the capping lookup still runs and is
    ''' logged, but its result is then replaced by Frame Width increased by 0.0625.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R67757(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Instruction 67757 for Window Part Instruction Value script version 15
        Dim sTempRuleCriteria As String = String.Empty
        ' Holds rc parsed as a number, and after arithmetic the adjusted result, before it is
        ' formatted back into rc.
        Dim fRuleValue1 As Single = 0.0
        Dim fRuleValue2 As Single = 0.0   ' value of the attribute to be added
        If PartID = 282 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Wood Length Horizontal")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67756, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Wood Length Horizontal")
        End If
        If PartID = 358 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Horizontal Length")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(68347, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Horizontal Length")
        End If
        If PartID = 354 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Horizontal Length Exterior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67771, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Horizontal Length Exterior")
        End If
        If PartID = 355 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Horizontal Length Interior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67772, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Horizontal Length Interior")
        End If
        ' Part 353 matches this rule in every series, so outside series 18 the interior track
        ' length is its final value.
        If PartID = 353 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Horizontal Length Interior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(83545, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Horizontal Length Interior")
        End If
        ' Runs after the rule above for the same part, so the 2.125 is subtracted from the
        ' interior track length just looked up. For example, a looked-up "36" gives 36 - 2.125 =
        ' 33.875.
        If PartID = 353 AndAlso winProps.iSeriesID = 18 Then
            sTempRuleCriteria = "2.125"
            ' If rc does not parse as a number, it is not changed, and no arithmetic happens.
            If FormatAsSingle(rc, fRuleValue1) Then
                If FormatAsSingle(sTempRuleCriteria, fRuleValue2) Then
                    fRuleValue1 = fRuleValue1 - fRuleValue2
                    rc = SingleToString(fRuleValue1)
                Else
                    ' Reached only when the constant itself fails to parse; rc then takes the
                    ' constant's text in place of a computed value.
                    rc = sTempRuleCriteria
                End If
            Else
                ' An empty rc that cannot be parsed becomes the m_sError message filled with the
                ' rule number and the verb. A non-empty rc that cannot be parsed passes through
                ' unchanged.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "83811", "subtract from")
                End If
            End If
            ' The history entry is written whichever branch ran, so it also records an unchanged
            ' or error rc.
            Call AddHistoryLogEntryStandardValueRule(83811, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractAttributeValue, BomHistoryTargets.IntermediateRuleResult, "2.125")
        End If
        If PartID = 295 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Capping Length Horizontal Interior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67764, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Capping Length Horizontal Interior")
        End If
        If PartID = 351 AndAlso winProps.iSeriesID = 1 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Frame Barrier")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67773, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Frame Barrier")
        End If
        ' AndAlso binds tighter than OrElse, so this reads as (362 and series 18) or (361 and
        ' series 18); neither part matches in any other series.
        If PartID = 362 AndAlso winProps.iSeriesID = 18 OrElse PartID = 361 AndAlso winProps.iSeriesID = 18 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Horizontal Length")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(70233, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Horizontal Length")
        End If
        ' Only part 362 gets the adjustment; part 361 keeps the plain horizontal length. For
        ' example, "48" becomes 48 - 0.0625 = 47.9375.
        If PartID = 362 AndAlso winProps.iSeriesID = 18 Then
            sTempRuleCriteria = "0.0625"
            If FormatAsSingle(rc, fRuleValue1) Then
                If FormatAsSingle(sTempRuleCriteria, fRuleValue2) Then
                    fRuleValue1 = fRuleValue1 - fRuleValue2
                    rc = SingleToString(fRuleValue1)
                Else
                    rc = sTempRuleCriteria
                End If
            Else
                If rc.Length = 0 Then
                    ' The empty-input error uses this rule's own number, 73449, so the message and
                    ' the history entry point to the same rule.
                    rc = String.Format(m_sError, "73449", "subtract from")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule(73449, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractAttributeValue, BomHistoryTargets.IntermediateRuleResult, "0.0625")
        End If
        ' Both parts read the exterior capping length; for part 363 the rule below may still
        ' overwrite it.
        If PartID = 363 OrElse PartID = 294 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Capping Length Horizontal Exterior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67765, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Capping Length Horizontal Exterior")
        End If
        ' Runs after the capping lookup, so in series 1 the Frame Width result is what part 363
        ' returns.
        If PartID = 363 AndAlso winProps.iSeriesID = 1 Then
            sTempRuleCriteria = IncreaseWindowDimensionValue(oAttributes, "Frame Width", "0.0625")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(73095, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Increase Dimension Value (Window)", "Frame Width", "0.0625")
        End If
        ' If no rule matched, the caller's rc comes back unchanged.
        GetWindowPartInstructionValue_Case15_R67757 = rc
    End Function

    ''' <summary>
    ''' Fills rc with a vertical length, flashing value or barrier value read from another
    ''' instruction of the current assembly, chosen by PartID. Part 358 is handled only in series
    ''' 18. Part 405 matches two rules, and both run and are logged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R67063(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Instruction 67063 for Window Part Instruction Value script version 15
        Dim sTempRuleCriteria As String = String.Empty
        If PartID = 414 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Frame Barrier")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67656, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Frame Barrier")
        End If
        If PartID = 358 AndAlso winProps.iSeriesID = 18 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Vertical Length Ext.")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(68344, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Vertical Length Ext.")
        End If
        If PartID = 406 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Vertical Length Int.")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67214, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Vertical Length Int.")
        End If
        If PartID = 407 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Vertical Length Ext.")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67219, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Vertical Length Ext.")
        End If
        If PartID = 481 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Vertical Length Int.")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(73546, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Track Vertical Length Int.")
        End If
        If PartID = 283 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Wood Length Vertical")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67654, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Wood Length Vertical")
        End If
        ' For part 405 this flashing value does not last: the capping rule further down matches
        ' the same part and overwrites rc.
        If PartID = 405 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Aluminum Flashing Exterior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67667, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Aluminum Flashing Exterior")
        End If
        If PartID = 408 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Aluminum Flashing Exterior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67668, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Aluminum Flashing Exterior")
        End If
        If PartID = 381 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Capping Length Vertical Interior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67062, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Capping Length Vertical Interior")
        End If
        ' Second rule for part 405; because it runs last, the vertical exterior capping length is
        ' the value returned for that part.
        If PartID = 405 Then
            sTempRuleCriteria = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Capping Length Vertical Exterior")
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryVirtualFunctionRule(67064, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Capping Length Vertical Exterior")
        End If
        ' Parts that no rule names return the incoming rc as it was.
        GetWindowPartInstructionValue_Case15_R67063 = rc
    End Function

    ''' <summary>
    ''' Sets rc to a fixed code chosen only by the grille value iGAI; PartID and AssemblyID are used
    ''' only in the history entries. iGAI 1 gives "156", 2 or 3 gives "152", and any other value
    ''' leaves rc as passed in.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R67650(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Instruction 67650 for Window Part Instruction Value script version 15
        Dim sTempRuleCriteria As String = String.Empty
        If gaProps.iGAI = 1 Then
            sTempRuleCriteria = "156"
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryStandardValueRule(67649, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "156")
        End If
        ' Cannot overlap with the iGAI = 1 rule above, so at most one of the two codes is set.
        If gaProps.iGAI = 3 OrElse gaProps.iGAI = 2 Then
            sTempRuleCriteria = "152"
            rc = sTempRuleCriteria
            Call AddHistoryLogEntryStandardValueRule(67651, rc, AssemblyID, InstructionID, PartID, -1, 1, 4, "152")
        End If
        GetWindowPartInstructionValue_Case15_R67650 = rc
    End Function

    ''' <summary>
    ''' Adds 0.0625 to the incoming rc for a fixed set of parts. Unlike the other functions it does
    ''' no lookup first, so it adjusts whatever value the caller passes in.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R89007(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Instruction 89007 for Window Part Instruction Value script version 15
        Dim sTempRuleCriteria As String = String.Empty
        Dim fRuleValue1 As Single = 0.0
        Dim fRuleValue2 As Single = 0.0   ' value of the attribute to be added
        ' AndAlso binds tighter than OrElse: parts 296, 542, 549 and 179 match in any assembly,
        ' but part 577 only in assembly 217.
        If PartID = 296 OrElse PartID = 542 OrElse PartID = 549 OrElse PartID = 179 OrElse AssemblyID = 217 AndAlso PartID = 577 Then
            sTempRuleCriteria = "0.0625"
            ' For example, an incoming "12.5" becomes 12.5 + 0.0625 = 12.5625. An rc that does not
            ' parse is left as it is, apart from the empty case below.
            If FormatAsSingle(rc, fRuleValue1) Then
                If FormatAsSingle(sTempRuleCriteria, fRuleValue2) Then
                    fRuleValue1 = fRuleValue1 + fRuleValue2
                    rc = SingleToString(fRuleValue1)
                Else
                    rc = sTempRuleCriteria
                End If
            Else
                ' An empty, unparseable rc becomes the m_sError message filled with rule 89006 and
                ' "add to".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89006", "add to")
                End If
            End If
            ' Logged as an add to the intermediate result whether or not the addition ran.
            Call AddHistoryLogEntryStandardValueRule(89006, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddToAttributeValue, BomHistoryTargets.IntermediateRuleResult, "0.0625")
        End If
        ' Parts outside the set return rc untouched.
        GetWindowPartInstructionValue_Case15_R89007 = rc
    End Function

End Class
