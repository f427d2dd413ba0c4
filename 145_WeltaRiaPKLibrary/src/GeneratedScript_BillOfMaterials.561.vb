' Computes a window part's instruction value for case 15, held as a string in rc, by running a
' fixed sequence of bill-of-materials rules, each gated on series, assembly or part numbers. The
' entry function passes rc through every matching step. Some steps replace rc with a window
' dimension or another assembly's instruction value, some subtract a constant from it, and others
' delegate to further rule functions in this partial class that take and return rc the same way.
' Because each step sees the result of the ones before it, order matters: a later match overwrites
' or adjusts an earlier one. Each value-producing step also records a history log entry tagged
' with its rule number.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

'***************************************************************************************
'** This section of GeneratedScript_BillOfMaterials is for generated sub routines with
'** changes to PartInstruction, QuantityFormula, Variable Label, or New Phantom data
'***************************************************************************************

' Generated Bom rule R60837
    Private Function GetWindowPartInstructionValue_Case15_R60837(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) as String
        
        ' Entry rule for case 15. rc arrives as the value computed so far and leaves as the final
        ' value, and it is returned unchanged when no condition matches. sTemp holds each step's
        ' raw value, and sngStr and sngTemp are the numeric operands for the subtraction steps.
        Dim sTemp As String = String.Empty
        Dim sngTemp As Single = 0
        Dim sngStr As Single = 0
        
        ' Series 2, 4, 5, 6, 19 and 21 to 24 go through R66912, while series 1 and 18 go through
        ' R66953 below. The two sets do not overlap, so at most one of them runs, and a series in
        ' neither set, for example 3, skips both.
        if(winProps.iSeriesID = 5 OR winProps.iSeriesID = 6 OR winProps.iSeriesID = 4 OR winProps.iSeriesID = 2 OR winProps.iSeriesID = 19 OR winProps.iSeriesID = 21 OR winProps.iSeriesID = 22 OR winProps.iSeriesID = 23 OR winProps.iSeriesID = 24) Then
rc = GetWindowPartInstructionValue_Case15_R66912(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(winProps.iSeriesID = 1 OR winProps.iSeriesID = 18) Then
rc = GetWindowPartInstructionValue_Case15_R66953(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Part 418 gets R67650 in every series except 1.
        If (PartID = 418 AND winProps.iSeriesID <> 1) Then
rc = GetWindowPartInstructionValue_Case15_R67650(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' VB evaluates And before Or, so each assembly check binds only to the part it is paired
        ' with. Parts 296, 542, 179 and 548 to 553 match in any assembly, while 512, 513 and 577
        ' match only in the listed assemblies. The rc from earlier steps is discarded and replaced
        ' with the window's frame width.
        if(AssemblyID = 216 AND PartID = 512 OR AssemblyID = 216 AND PartID = 513 OR PartID = 296 OR PartID = 542 OR PartID = 179 OR PartID = 549 OR PartID = 550 OR PartID = 548 OR PartID = 552 OR PartID = 553 OR AssemblyID = 216 AND PartID = 577 OR AssemblyID = 217 AND PartID = 577) Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(89657, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Dimension Value (Window)", "Frame Width")
End If
        
        ' Largely the same parts as the block above, so part 296, for example, passes both blocks:
        ' the frame width is written twice and two history entries are logged, 89657 and 73080.
        ' Assembly 216 part 361 is the only new case here, and 216/577 is not included.
        if(AssemblyID = 216 AND PartID = 512 OR AssemblyID = 216 AND PartID = 513 OR PartID = 296 OR PartID = 542 OR PartID = 179 OR PartID = 549 OR PartID = 550 OR PartID = 548 OR PartID = 552 OR PartID = 553 OR AssemblyID = 216 AND PartID = 361) Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(73080, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Dimension Value (Window)", "Frame Width")
End If
        
        ' Runs after the frame width was loaded, so for these parts rc becomes frame width minus
        ' 2.5625; a width of 36 gives 33.4375. Assembly 217 part 577 is covered here, but assembly
        ' 216 part 577 keeps the plain width.
        if(PartID = 296 OR PartID = 542 OR PartID = 549 OR PartID = 550 OR PartID = 548 OR PartID = 552 OR PartID = 553 OR PartID = 179 OR AssemblyID = 217 AND PartID = 577) Then
            sTemp = "2.5625"
            ' Subtraction pattern: rc is converted with FormatAsSingle. If that fails and rc is
            ' empty, rc becomes an error text built from m_sError with the rule number, while a
            ' non-empty non-numeric rc passes through unchanged. The history entry after the block
            ' is logged in every case, including failure.
            If FormatAsSingle(rc, sngStr) Then
                If FormatAsSingle(sTemp, sngTemp) Then
                    sngStr = sngStr - sngTemp
                    rc = SingleToString(sngStr)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89659", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(89659, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubtract, BomHistoryTargets.eQuantity, "2.5625")
        End If
        
        ' Series 21 to 24 run R89007 here, after the frame-width steps, so it can replace or
        ' adjust what they produced. These series also reach R90210 further down.
        if(winProps.iSeriesID = 21 OR winProps.iSeriesID = 22 OR winProps.iSeriesID = 23 OR winProps.iSeriesID = 24) Then
rc = GetWindowPartInstructionValue_Case15_R89007(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Uses frame height instead of width for parts 512, 513 and 577 in assemblies 214 and 215,
        ' and for parts 194 and 554 in any assembly.
        if(AssemblyID = 214 AND PartID = 512 OR AssemblyID = 214 AND PartID = 513 OR AssemblyID = 215 AND PartID = 513 OR AssemblyID = 215 AND PartID = 512 OR PartID = 194 OR PartID = 554 OR AssemblyID = 214 AND PartID = 577 OR AssemblyID = 215 AND PartID = 577) Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(69715, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Dimension Value (Window)", "Frame Height")
End If
        
        ' Part 578 in assemblies 214 and 215 and part 579 in 216 copy another instruction of the
        ' current assembly. The instruction is named as text and resolved by
        ' GetOtherAssemblyInstructionValue.
        if(AssemblyID = 214 AND PartID = 578 OR AssemblyID = 215 AND PartID = 578 OR AssemblyID = 216 AND PartID = 579) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Extensions Assembly Cut Length")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(82541, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Extensions Assembly Cut Length")
        End If
        
        ' Parts 595, 596 and 597 read the same instruction but log under different rule numbers,
        ' 84108 versus 84109.
        if(PartID = 595) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Exterior Extension Cutlength")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(84108, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Exterior Extension Cutlength")
End If
        
        if(PartID = 596 OR PartID = 597) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Exterior Extension Cutlength")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(84109, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Exterior Extension Cutlength")
End If
        
        ' Exactly one of this branch and the next runs: R69716 for every series other than 1, and
        ' R72754 for series 1.
        if(NOT(winProps.iSeriesID = 1)) Then
rc = GetWindowPartInstructionValue_Case15_R69716(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(winProps.iSeriesID = 1) Then
rc = GetWindowPartInstructionValue_Case15_R72754(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Part 364 reads the frame width from the Slider Head assembly rather than from the
        ' window, then subtracts 1.5, so a width of 30 yields 28.5.
        if(PartID = 364) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Slider Head", "Frame Width")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(60917, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Slider Head", "Frame Width")
            sTemp = "1.5"
            If FormatAsSingle(rc, sngStr) Then
                If FormatAsSingle(sTemp, sngTemp) Then
                    sngStr = sngStr - sngTemp
                    rc = SingleToString(sngStr)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "60918", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(60918, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubtract, BomHistoryTargets.eQuantity, "1.5")
        End If
        
        ' For parts 560 and 561, rc becomes the current assembly's frame height minus 2.25, so 48
        ' becomes 45.75.
        if(PartID = 560 OR PartID = 561) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(74221, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Height")
            sTemp = "2.25"
            If FormatAsSingle(rc, sngStr) Then
                If FormatAsSingle(sTemp, sngTemp) Then
                    sngStr = sngStr - sngTemp
                    rc = SingleToString(sngStr)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "74223", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(74223, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubtract, BomHistoryTargets.eQuantity, "2.25")
        End If
        
        ' Second pass for series 21 to 24, placed after the part-specific steps so that R90210 can
        ' override them.
        if(winProps.iSeriesID = 21 OR winProps.iSeriesID = 22 OR winProps.iSeriesID = 23 OR winProps.iSeriesID = 24) Then
rc = GetWindowPartInstructionValue_Case15_R90210(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Parts 562, 563, 565, 566 and 609 all take the plain frame height, split across three
        ' blocks that each log their own rule number.
        if(PartID = 562 OR PartID = 566) Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(74232, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Dimension Value (Window)", "Frame Height")
End If
        
        if(PartID = 563 OR PartID = 565) Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(74239, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Dimension Value (Window)", "Frame Height")
End If
        
        if(PartID = 609) Then
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(88008, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Dimension Value (Window)", "Frame Height")
End If
        
        ' The last three blocks split by series so that exactly one runs: R84703 for 18, R83783
        ' for 1 and R83780 for all others. Because they come last, they see every earlier result
        ' and can override it before rc is returned.
        if(winProps.iSeriesID = 18) Then
rc = GetWindowPartInstructionValue_Case15_R84703(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(winProps.iSeriesID = 1) Then
rc = GetWindowPartInstructionValue_Case15_R83783(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        If (NOT (winProps.iSeriesID = 1) AND winProps.iSeriesID <> 18) Then
rc = GetWindowPartInstructionValue_Case15_R83780(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
Return rc
End Function

' Generated Bom rule R66912
    Private Function GetWindowPartInstructionValue_Case15_R66912(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) as String
        
        ' Shared rule for the series listed in the entry function. It starts from whatever S2
        ' produces for this part, then lets part-specific steps replace or adjust that value in
        ' order.
        Dim sTemp As String = String.Empty
        Dim sngTemp As Single = 0
        Dim sngStr As Single = 0
        
        ' The condition is the constant True, so S2 always runs first and its result is the base
        ' value for the remaining steps.
        if(True) Then
rc = GetWindowPartInstructionValue_Case15_S2(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Part 521 discards the S2 result and takes the current assembly's security bar length
        ' instruction instead.
        if(PartID = 521) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Security Bar Length (Bar)")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(71722, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Security Bar Length (Bar)")
        End If
        
        ' For parts 452 and 453, rc becomes the current assembly's frame height minus 0.0625, so
        ' 60 gives 59.9375. The subtraction logs as rule 87612.
        if(PartID = 452 OR PartID = 453) Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
            rc = sTemp
            Me.AddHistoryLogEntryVirtualFunctionRule(68768, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eAdd, BomHistoryTargets.eQuantity, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Height")
            sTemp = "0.0625"
            If FormatAsSingle(rc, sngStr) Then
                If FormatAsSingle(sTemp, sngTemp) Then
                    sngStr = sngStr - sngTemp
                    rc = SingleToString(sngStr)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "87612", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(87612, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubtract, BomHistoryTargets.eQuantity, "0.0625")
        End If
        
        ' Only series 24 reaches R89797. R66912 is entered for series 21 to 23 as well, but those
        ' skip this call.
        if(winProps.iSeriesID = 24) Then
rc = GetWindowPartInstructionValue_Case15_R89797(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Each of the following calls hands a group of parts to its own rule function, and no part
        ' appears in two of these groups. Parts 472 and 473 additionally get the subtraction
        ' further down.
        if(PartID = 403 OR PartID = 288) Then
rc = GetWindowPartInstructionValue_Case15_R66898(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 421 OR PartID = 287 OR PartID = 422) Then
rc = GetWindowPartInstructionValue_Case15_R66899(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 286 OR PartID = 466 OR PartID = 470 OR PartID = 473) Then
rc = GetWindowPartInstructionValue_Case15_R66901(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 285 OR PartID = 467 OR PartID = 471 OR PartID = 472) Then
rc = GetWindowPartInstructionValue_Case15_R66910(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        ' Runs after R66901 for part 473 and R66910 for part 472, so 0.0625 comes off whatever
        ' those produced; a value of 20 becomes 19.9375.
        if(PartID = 472 OR PartID = 473) Then
            sTemp = "0.0625"
            If FormatAsSingle(rc, sngStr) Then
                If FormatAsSingle(sTemp, sngTemp) Then
                    sngStr = sngStr - sngTemp
                    rc = SingleToString(sngStr)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "72542", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(72542, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.eSubtract, BomHistoryTargets.eQuantity, "0.0625")
        End If
        
        if(PartID = 463 OR PartID = 462 OR PartID = 461 OR PartID = 312 OR PartID = 316) Then
rc = GetWindowPartInstructionValue_Case15_R72097(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 447) Then
rc = GetWindowPartInstructionValue_Case15_R68600(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 448 OR PartID = 451 OR PartID = 450 OR PartID = 449) Then
rc = GetWindowPartInstructionValue_Case15_R68598(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 47 OR PartID = 48 OR PartID = 606) Then
rc = GetWindowPartInstructionValue_Case15_R66931(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
        if(PartID = 193 OR PartID = 46) Then
rc = GetWindowPartInstructionValue_Case15_R66933(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        
' For parts that match none of the conditions after S2, this is still the S2 result.
Return rc
End Function


End Class
