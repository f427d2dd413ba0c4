' Works out one instruction value for a window part, a number kept as a string, by passing a
' running result rc through a fixed chain of blocks. The blocks are keyed on the part number, the
' window's series and its base product type. A block either seeds rc from an instruction of the
' current assembly or from a window dimension, or adds or subtracts a constant, or hands rc to a
' GetWindowPartInstructionValue_Case15_R helper and takes back its return value. Each seed and
' each adjustment writes a history entry through the AddHistoryLogEntry calls. Later blocks read
' or overwrite what earlier ones left, so the order of the blocks decides the value returned.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports ProductKnowledge = WeltaRia.PKLibrary
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Because rc is passed ByVal, the caller's variable is untouched and only the return value
    ''' carries the result. If none of the part, series or product type tests applies, the incoming
    ''' rc is returned unchanged. oRule goes to every helper and to CSRuleVariableValue, while
    ''' gaProps is only forwarded to the helpers.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_S2(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' originalLength and dimDelta are scratch values shared by every add or subtract block;
        ' each block parses into them again, so nothing carries over between blocks except through
        ' rc.
        Dim originalLength As Single
        Dim dimDelta As Single
        ' retval holds either the fetched source value or the constant's text, depending on the
        ' step; it is not the value returned.
        Dim retval As String = String.Empty
        originalLength = 0.0
        dimDelta = 0.0
        ' Part 282 takes the current assembly's Frame Width and subtracts 1.3125. With a Frame
        ' Width of 36 this gives 36 - 1.3125 = 34.6875, which SingleToString turns back into rc's
        ' string form.
        If (PartID = 282) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            ' rc is replaced, not adjusted, so whatever the caller passed in is discarded for this
            ' part.
            rc = retval
            ' Logs the fetched value as the starting value, with the source assembly and
            ' instruction names, before any arithmetic changes it.
            Me.AddHistoryLogEntryVirtualFunctionRule(67596, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            retval = "1.3125"
            ' The subtraction only happens when both rc and the constant parse; the code then
            ' reads the parsed rc from originalLength and the constant from dimDelta.
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    ' If the constant fails to parse, its text replaces rc rather than leaving the
                    ' old value.
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                ' A non-numeric but non-empty rc is left as it is; only an empty rc becomes an
                ' error message, built from m_sError with this step's number and the verb of the
                ' operation.
                rc = String.Format(Me.m_sError, "67597", "subtract from")
            End If
            ' The step is logged whichever branch ran above, so the history records the new value,
            ' the error text or the unchanged rc.
            Me.AddHistoryLogEntryStandardValueRule(67597, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.3125")
        End If
        ' For series 21, 22, 23 or 24 this helper gets the current rc for every part, not only the
        ' parts handled here, and its return replaces rc. The same series test guards several
        ' later helpers at different points in the chain, so moving a helper call changes which
        ' seeds and adjustments it sees.
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R88851(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Parts 290, 482 and 483 are seeded from Frame Width here, but only 290 and 482 get the
        ' subtraction that follows, so 483 keeps the raw Frame Width unless a later helper changes
        ' it.
        If (((PartID = 290) _
                    OrElse (PartID = 482)) _
                    OrElse (PartID = 483)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(66914, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If
        ' Example: a Frame Width of 40 for part 290 becomes 40 - 2.625 = 37.375.
        If ((PartID = 290) _
                    OrElse (PartID = 482)) Then
            retval = "2.625"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "66911", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66911, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "2.625")
        End If
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R88763(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Parts 294 and 485 receive Frame Width with no constant adjustment in this method; only a
        ' later helper can change it.
        If ((PartID = 294) _
                    OrElse (PartID = 485)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(66922, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If
        ' Parts 295 and 484 get Frame Width less 0.125, so 36 becomes 35.875.
        If ((PartID = 295) _
                    OrElse (PartID = 484)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(66923, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            retval = "0.125"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "66924", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66924, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "0.125")
        End If
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R88853(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' These five parts start from the window's own Frame Width rather than from another
        ' assembly instruction, and the constant removed afterwards depends on the part.
        If (((((PartID = 455) _
                    OrElse (PartID = 454)) _
                    OrElse (PartID = 456)) _
                    OrElse (PartID = 363)) _
                    OrElse (PartID = 353)) Then
            ' GetWindowDimensionValue takes only the dimension name, with no assembly argument,
            ' unlike the other seeds; its history label differs to match.
            retval = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(68767, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Dimension Value (Window)", New String() {"Frame Width"})
        End If
        ' 363 and 353 lose 2.625, 454 loses the same amount in its own block with a different
        ' logged step number, and 455 gets no constant here.
        If ((PartID = 363) _
                    OrElse (PartID = 353)) Then
            retval = "2.625"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "74187", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(74187, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "2.625")
        End If
        ' Kept apart from the 363/353 block so that part 454 logs its own step number, although
        ' the arithmetic is the same.
        If (PartID = 454) Then
            retval = "2.625"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "68769", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(68769, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "2.625")
        End If
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R89092(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Part 456 subtracts 0.9375 only after the series 21 to 24 helper above has run, so that
        ' helper sees the unreduced Frame Width; 36 becomes 35.0625 when the helper leaves rc
        ' alone.
        If (PartID = 456) Then
            retval = "0.9375"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "69819", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(69819, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "0.9375")
        End If
        ' The two base product type tests exclude each other: any window not of type SLD44 goes
        ' through R88262 whatever its part, while SLD44 windows reach R88264 only for part 534.
        If (winProps.iBasePType <> WeltaRia.ProductTypes.ProductTypes_SLD44) Then
            rc = GetWindowPartInstructionValue_Case15_R88262(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        If ((PartID = 534) _
                    AndAlso (winProps.iBasePType = WeltaRia.ProductTypes.ProductTypes_SLD44)) Then
            rc = GetWindowPartInstructionValue_Case15_R88264(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Part 281 repeats the part 282 sequence with its own step numbers: Frame Width less
        ' 1.3125.
        If (PartID = 281) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(67598, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            retval = "1.3125"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "67599", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67599, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.3125")
        End If
        ' 296 and 542 are seeded from Frame Width with no constant adjustment here.
        If ((PartID = 296) _
                    OrElse (PartID = 542)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(70810, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If
        ' 291 and 488 take Frame Width less 1.5, so 48 becomes 46.5.
        If ((PartID = 291) _
                    OrElse (PartID = 488)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(66934, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            retval = "1.5"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "67381", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67381, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.5")
        End If
        ' 438 and 487 use the same 1.5 subtraction as the block above but log distinct step
        ' numbers.
        If ((PartID = 438) _
                    OrElse (PartID = 487)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(69787, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            retval = "1.5"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "69788", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(69788, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.5")
        End If
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R88750(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' 376 and 297 share the Frame Width seed, then split: 376 subtracts 1.375 next, while 297
        ' waits until after the R88994 helper and then has constants added.
        If ((PartID = 376) _
                    OrElse (PartID = 297)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(67382, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If
        If (PartID = 376) Then
            retval = "1.375"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "67383", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67383, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.375")
        End If
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R88994(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Part 297 is the only part here whose constants are added, so the error text uses the add
        ' verb and the history action is AddToValue.
        If (PartID = 297) Then
            retval = "1.625"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength + dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "80049", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(80049, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddToValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.625")
        End If
        ' Loads oRule with the number that the next block logs, before oRule is passed to
        ' CSRuleVariableValue; this runs for every part, although the block it prepares only acts
        ' for part 297.
        oRule.SetMainProperties(90108, 0, 0, 0, 15, 0)
        ' Each OrElse term tests PartID = 297 first, and AndAlso short-circuits, so
        ' CSRuleVariableValue is only called for part 297. It is then called up to four times,
        ' once per answer text, and stops at the first match; each literal quote in the answers is
        ' written doubled.
        If ((PartID = 297) _
                    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.NumericMenuRuleVariableType, winProps.QV7_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""")) _
                    OrElse ((PartID = 297) _
                    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.NumericMenuRuleVariableType, winProps.QV7_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould")) _
                    OrElse ((PartID = 297) _
                    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.NumericMenuRuleVariableType, winProps.QV7_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""")) _
                    OrElse ((PartID = 297) _
                    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.NumericMenuRuleVariableType, winProps.QV7_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""")) Then
            ' Worked example for part 297 with a Frame Width of 36 and the helper leaving rc
            ' alone: 36 + 1.625 = 37.625, and this step makes it 37.75.
            retval = "0.125"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength + dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "90108", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(90108, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddToValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "0.125")
        End If
        ' Sets oRule again for the second answer test. The "Contour PVC Capped Wood Brickmould
        ' 2""" answer is in both lists, so a part 297 with that answer gets +0.125 and then +1,
        ' ending at 38.75 in the example above.
        oRule.SetMainProperties(87635, 0, 0, 0, 15, 0)
        If ((PartID = 297) _
                    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.NumericMenuRuleVariableType, winProps.QV7_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""")) _
                    OrElse ((PartID = 297) _
                    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.NumericMenuRuleVariableType, winProps.QV7_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""")) Then
            retval = "1"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength + dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "87635", "add to")
            End If
            Me.AddHistoryLogEntryStandardValueRule(87635, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddToValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1")
        End If
        ' 377 and 612 take Frame Width less 2.6875, so 36 becomes 33.3125.
        If ((PartID = 377) _
                    OrElse (PartID = 612)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(69789, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
            retval = "2.6875"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "69790", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(69790, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "2.6875")
        End If
        If (((winProps.iSeriesID = 21) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse ((winProps.iSeriesID = 23) _
                    OrElse (winProps.iSeriesID = 24))) Then
            rc = GetWindowPartInstructionValue_Case15_R89005(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' 380 and 299 are left entirely to the R73618 helper, which receives whatever rc holds at
        ' this point.
        If ((PartID = 380) _
                    OrElse (PartID = 299)) Then
            rc = GetWindowPartInstructionValue_Case15_R73618(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Part 323 starts from Slider Sash Width instead of Frame Width and subtracts 1.4375, so
        ' 30 becomes 28.5625.
        If (PartID = 323) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(66938, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Sash Width"})
            retval = "1.4375"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "66939", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(66939, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.4375")
        End If
        ' Part 457 takes the exterior slider track length unchanged.
        If (PartID = 457) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Track Horizontal Length Exterior")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(68777, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Track Horizontal Length Exterior"})
        End If
        ' 459 and 458 take the slider glass width unchanged.
        If ((PartID = 459) _
                    OrElse (PartID = 458)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Width")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(86177, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Glass Width"})
        End If
        ' The two series lists here share no value, so at most one of R88198 and R88199 runs.
        ' Series 21 to 24 fall in one list or the other and have already passed through the
        ' earlier series helpers.
        If ((((winProps.iSeriesID = 2) _
                    OrElse (winProps.iSeriesID = 19)) _
                    OrElse (winProps.iSeriesID = 23)) _
                    OrElse (winProps.iSeriesID = 24)) Then
            rc = GetWindowPartInstructionValue_Case15_R88198(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        If ((((winProps.iSeriesID = 4) _
                    OrElse (winProps.iSeriesID = 5)) _
                    OrElse (winProps.iSeriesID = 22)) _
                    OrElse (winProps.iSeriesID = 21)) Then
            rc = GetWindowPartInstructionValue_Case15_R88199(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' 535, 536 and 537 are left to the R70143 helper.
        If (((PartID = 536) _
                    OrElse (PartID = 535)) _
                    OrElse (PartID = 537)) Then
            rc = GetWindowPartInstructionValue_Case15_R70143(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' The blocks from here on work from Frame Height rather than Frame Width; part 283 takes
        ' it unchanged.
        If (PartID = 283) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(67595, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Height"})
        End If
        ' 395, 480, 481 and 516 share the Frame Height seed, and only 516 then loses 6.0625, so a
        ' height of 60 becomes 53.9375.
        If ((((PartID = 395) _
                    OrElse (PartID = 480)) _
                    OrElse (PartID = 481)) _
                    OrElse (PartID = 516)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(66940, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Height"})
        End If
        If (PartID = 516) Then
            retval = "6.0625"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "70134", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(70134, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "6.0625")
        End If
        ' 381 and 486 take Frame Height less 1.25, so 48 becomes 46.75.
        If ((PartID = 381) _
                    OrElse (PartID = 486)) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(67386, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Height"})
            retval = "1.25"
            If (Me.FormatAsSingle(rc, originalLength) = True) Then
                If (Me.FormatAsSingle(retval, dimDelta) = True) Then
                    originalLength = (originalLength - dimDelta)
                    rc = Me.SingleToString(originalLength)
                Else
                    rc = retval
                End If
            ElseIf (rc.Length = 0) Then
                rc = String.Format(Me.m_sError, "67387", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(67387, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "1.25")
        End If
        ' Part 544 is the last seed and takes the finished security bar length unchanged.
        If (PartID = 544) Then
            retval = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Security Bar Length (Finished)")
            rc = retval
            Me.AddHistoryLogEntryVirtualFunctionRule(71721, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetOriginalValue, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Security Bar Length (Finished)"})
        End If
        ' rc holds the last value any block wrote; for a part that no block names, it is whatever
        ' the caller passed in, unless a series or product type helper replaced it.
        Return rc
    End Function

End Class
