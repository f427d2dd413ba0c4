' Works out bill-of-materials instruction values for window parts by running a fixed sequence of
' tests on part numbers, assembly numbers and question answers. Each test that matches assigns a
' value and records a history entry with its rule number. The tests never stop early, so when
' several match, the method returns the value from the last one. The case 904 routine picks a
' material category and hands off to two nested routines when the frame brickmould or nail-fin
' answer matches; it passes them its rule object and window properties. The case 656 and 1039
' routines each return the output of one named custom function. The case 417 routine builds
' grille-app, window and window-set property objects and passes them, with the running value,
' through a chain of per-rule routines.
Imports WeltaRia
Imports WeltaRia.NonCS_Proxies

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns a material category string for PartID. The first block always runs, so whatever rc
    ''' holds on entry is overwritten with OTHER, and each later block that matches overwrites rc
    ''' again. For example, part 372 becomes WOOD, may then become ALUMINIUM or PVC through the
    ''' brickmould rules, and no later list includes it, so that value is returned.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case904_S3(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPIV904) As String
        ' found only carries each constant into rc. The method returns rc, not found.
        Dim found As String = String.Empty
        ' The condition is constant, so every call starts from OTHER and logs rule 70873. Any part
        ' that none of the lists below includes ends as OTHER.
        If True Then
            found = "OTHER"
            ' rc is assigned before the history call so the logged entry carries the value now in
            ' force. The same order is kept in every block below.
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70873, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "OTHER")
        End If
        ' The lists are tested one after another with separate If statements rather than ElseIf.
        ' One part can therefore match several blocks and produce several history entries, and the
        ' last match decides the value.
        If PartID = 281 OrElse PartID = 283 OrElse PartID = 282 OrElse PartID = 512 OrElse PartID = 513 OrElse PartID = 372 OrElse PartID = 373 OrElse PartID = 109 OrElse PartID = 110 OrElse PartID = 95 OrElse PartID = 548 OrElse PartID = 296 OrElse PartID = 577 Then
            found = "WOOD"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70871, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "WOOD")
        End If
        If PartID = 421 OrElse PartID = 466 OrElse PartID = 467 OrElse PartID = 403 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70872, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        ' Parts 532 and 533 are also in the rule 72541 list further down. Both lists assign PVC,
        ' so the value does not change, but each of these parts gets two PVC history entries.
        If PartID = 485 OrElse PartID = 484 OrElse PartID = 482 OrElse PartID = 295 OrElse PartID = 294 OrElse PartID = 351 OrElse PartID = 362 OrElse PartID = 361 OrElse PartID = 532 OrElse PartID = 533 OrElse PartID = 579 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70906, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        ' Part 380 is set to PVC here and is also in the ASSEMBLY list further down, so it ends as
        ' ASSEMBLY. Parts 179 and 194 reappear in the rule 73430 list with the same PVC value.
        If PartID = 291 OrElse PartID = 488 OrElse PartID = 612 OrElse PartID = 438 OrElse PartID = 487 OrElse PartID = 299 OrElse PartID = 410 OrElse PartID = 380 OrElse PartID = 539 OrElse PartID = 540 OrElse PartID = 179 OrElse PartID = 194 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70897, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        If PartID = 480 OrElse PartID = 486 OrElse PartID = 381 OrElse PartID = 408 OrElse PartID = 554 OrElse PartID = 414 OrElse PartID = 578 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70901, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        If PartID = 462 OrElse PartID = 463 OrElse PartID = 312 OrElse PartID = 313 OrElse PartID = 311 OrElse PartID = 314 OrElse PartID = 461 OrElse PartID = 462 OrElse PartID = 316 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70902, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        If PartID = 47 OrElse PartID = 46 OrElse PartID = 193 OrElse PartID = 48 OrElse PartID = 562 OrElse PartID = 566 OrElse PartID = 606 Then
            found = "ALUMINIUM"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70899, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "ALUMINIUM")
        End If
        If PartID = 374 OrElse PartID = 375 OrElse PartID = 267 OrElse PartID = 268 OrElse PartID = 269 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(72090, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        If PartID = 616 OrElse PartID = 615 OrElse PartID = 614 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(90265, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If

        '' These R rules nested 
        ' rule: 75957
        oRule.SetMainProperties(75957, 0, 0, 0, 0, 0)
        ' oRule is set to rule 75957 just before this test, so the question lookup is made under
        ' that rule number. Only the aluminium extruded brickmould answer sends the WOOD parts
        ' 372, 373, 109, 110 and 95 to ALUMINIUM.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "Aluminum Extruded Brickmould - 1 1/4""" Then
            ' The nested routine receives the current rc, and its return replaces rc. For parts it
            ' does not list, it hands rc back unchanged.
            rc = GetWindowPartInstructionValue_Case904_R75957(AssemblyID, PartID, InstructionID, rc, oRule, winProps)
        End If
        ' rule: 75955
        oRule.SetMainProperties(75955, 0, 0, 0, 0, 0)
        ' OrElse stops at the first answer that matches, so the same question is looked up between
        ' one and five times. None of these five answers is the one tested for rule 75957, so for
        ' a given answer at most one of the two nested rules runs.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "Special BM for Shapes" Then
            rc = GetWindowPartInstructionValue_Case904_R75955(AssemblyID, PartID, InstructionID, rc, oRule, winProps)
        End If
        ' These blocks run after the brickmould rules, so any of them could override a nested
        ' result. None of them lists the five parts handled by the nested rules, so those results
        ' stand.
        If PartID = 390 Then
            found = "LABOUR"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70878, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "LABOUR")
        End If
        If PartID = 521 Then
            found = "CUS-HARDW"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(79929, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "CUS-HARDW")
        End If
        If PartID = 446 OrElse PartID = 76 OrElse PartID = 75 OrElse PartID = 416 OrElse PartID = 214 Then
            found = "GLASS"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70880, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "GLASS")
        End If
        If PartID = 473 OrElse PartID = 472 OrElse PartID = 592 Then
            found = "STEEL"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70881, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "STEEL")
        End If
        ' Because this block comes after the earlier PVC list that also contains 380, part 380
        ' ends here as ASSEMBLY with two history entries, first PVC and then ASSEMBLY.
        If PartID = 286 OrElse PartID = 285 OrElse PartID = 288 OrElse PartID = 287 OrElse PartID = 380 OrElse PartID = 395 OrElse PartID = 290 OrElse PartID = 407 OrElse PartID = 406 OrElse PartID = 411 OrElse PartID = 412 OrElse PartID = 355 OrElse PartID = 354 Then
            found = "ASSEMBLY"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(70896, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "ASSEMBLY")
        End If
        ' This is the longest list. Every part in it is set to ALUMINIUM and logged as rule 88347,
        ' unless a later block lists it again.
        If PartID = 376 OrElse PartID = 377 OrElse PartID = 530 OrElse PartID = 531 OrElse PartID = 363 OrElse PartID = 353 OrElse PartID = 324 OrElse PartID = 297 OrElse PartID = 325 OrElse PartID = 455 OrElse PartID = 456 OrElse PartID = 452 OrElse PartID = 453 OrElse PartID = 447 OrElse PartID = 449 OrElse PartID = 450 OrElse PartID = 448 OrElse PartID = 457 OrElse PartID = 459 OrElse PartID = 458 OrElse PartID = 454 OrElse PartID = 563 OrElse PartID = 565 OrElse PartID = 595 OrElse PartID = 596 OrElse PartID = 609 Then
            found = "ALUMINIUM"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(88347, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "ALUMINIUM")
        End If
        If PartID = 451 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(88346, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        If PartID = 49 Then
            found = "MESH"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(72172, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "MESH")
        End If
        If PartID = 499 OrElse PartID = 508 OrElse PartID = 495 OrElse PartID = 501 OrElse PartID = 573 OrElse PartID = 572 OrElse PartID = 576 OrElse PartID = 574 Then
            found = "HANDLES"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(72614, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "HANDLES")
        End If
        If PartID = 532 OrElse PartID = 533 OrElse PartID = 536 OrElse PartID = 535 OrElse PartID = 537 OrElse PartID = 534 OrElse PartID = 348 OrElse PartID = 349 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(72541, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If
        If PartID = 179 OrElse PartID = 194 OrElse PartID = 550 OrElse PartID = 549 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(73430, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If

        ' Returns the last value assigned. Because the first block always runs, the result is
        ' never empty.
        Return rc
    End Function

    ''' <summary>
    ''' Runs only for the aluminium extruded brickmould answer. It changes the five parts that the
    ''' base list set to WOOD to ALUMINIUM and logs rule 75956. Any other part gets the incoming rc
    ''' back unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case904_R75957(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPIV904) As String
        Dim found As String = String.Empty

        If PartID = 372 OrElse PartID = 373 OrElse PartID = 109 OrElse PartID = 110 OrElse PartID = 95 Then
            found = "ALUMINIUM"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(75956, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "ALUMINIUM")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Counterpart of the rule 75957 routine for the PVC brickmould and nail-fin answers. The same
    ''' five parts become PVC and are logged as rule 75954, and other parts keep the incoming rc.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case904_R75955(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPIV904) As String
        Dim found As String = String.Empty

        If PartID = 372 OrElse PartID = 373 OrElse PartID = 109 OrElse PartID = 110 OrElse PartID = 95 Then
            found = "PVC"
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryStandardValueRule(75954, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "PVC")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns whatever the named custom function gives for this window, assembly and part, and
    ''' logs it as custom-function rule 55775. rc starts empty, but the block always replaces it, so
    ''' the result is exactly the function's output.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case656(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        ' The wrapping and grille app are read from the window before the rule object is filled
        ' in. A SourceWindow of Nothing would therefore throw at this member access.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        '' Standard Value Rule (Custom Function)
        Dim found As String = String.Empty
        ' The lookup attributes bundle the window, assembly and part, so the custom function works
        ' on the same part that the instruction belongs to.
        Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        If True Then
            found = CustomBOMValue("GetCurrentPartName", New CustomBOMValueParam(oLookupAttributes))
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryCustomFunctionRule(55775, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "GetCurrentPartName")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Has the same shape as case 656, but calls a different named custom function and logs rule
    ''' 79579. The function's return is passed through unchanged as the instruction value.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case1039(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        '' Standard Value Rule (Custom Function)
        Dim found As String = String.Empty
        Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        If True Then
            found = CustomBOMValue("GetMasoniteEconomyDoorCost", New CustomBOMValueParam(oLookupAttributes))
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryCustomFunctionRule(79579, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, "GetMasoniteEconomyDoorCost")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns an instruction value produced by a chain of per-rule routines. rc starts empty and
    ''' stays empty when no guard matches. Each routine receives the current rc and its return
    ''' replaces it, so the order of these tests matters wherever their guards overlap.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oWindowset As AWindowset = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' The parent window set is read here so that the window-set property object below can be
        ' built alongside the grille-app and window objects.
        oWindowset = oWindow.ParentWindowset

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        '' Standard Value Rule (Windows)
        Dim found As String = String.Empty
        ' The three property objects are created once per call and shared by every rule routine
        ' below. The window object also caches a custom-condition result, which the part 155 test
        ' uses.
        Dim gaProps As New GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV417(oGrilleApp)
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPIV417(oWindow)
        Dim wsProps As New GeneratedScript_BillOfMaterials.WindowSetInfo_WNPIV417(oWindowset)
        Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        If PartID = 241 OrElse PartID = 538 Then
            rc = GetWindowPartInstructionValue_Case417_R56046(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 79 Then
            rc = GetWindowPartInstructionValue_Case417_R56141(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 188 Then
            rc = GetWindowPartInstructionValue_Case417_R56145(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        ' This guard does not test PartID, so for assembly 83 of this product type the rule runs
        ' alongside any part-specific rule. For example, part 215 goes through R56152 and then
        ' R56030, which receives R56152's result as rc and whose return is kept.
        If AssemblyID = 83 AndAlso winProps.iPType = ProductTypes.TenTwentySevenHungarianVinyl Then
            rc = GetWindowPartInstructionValue_Case417_R56152(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 215 Then
            rc = GetWindowPartInstructionValue_Case417_R56030(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 216 Then
            rc = GetWindowPartInstructionValue_Case417_R56153(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 263 Then
            rc = GetWindowPartInstructionValue_Case417_R86787(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        ' AndAlso binds tighter than OrElse, so this reads as (assembly 73 and part 155) or
        ' (assembly 61 and part 155).
        If AssemblyID = 73 AndAlso PartID = 155 OrElse AssemblyID = 61 AndAlso PartID = 155 Then
            ' The not-set flag makes the custom condition run at most once per winProps object and
            ' reuses the stored result after that. The result is stored before the flag is
            ' cleared, so a reader never sees the flag cleared without a value.
            If winProps.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass Then
                winProps.CF_IsFullSideliteWithFixedSizeDecorativeGlass = CustomCondition("IsFullSideliteWithFixedSizeDecorativeGlass", New CustomBOMValueConditionParam(oLookupAttributes))
                winProps.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass = False
            End If
            ' Rule 56161 applies only when the unit is not a full sidelite with fixed-size
            ' decorative glass.
            If Not winProps.CF_IsFullSideliteWithFixedSizeDecorativeGlass Then
                rc = GetWindowPartInstructionValue_Case417_R56161(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
            End If
        End If
        If PartID = 266 Then
            rc = GetWindowPartInstructionValue_Case417_R56162(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 270 Then
            rc = GetWindowPartInstructionValue_Case417_R56169(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 335 Then
            rc = GetWindowPartInstructionValue_Case417_R57306(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        ' The rule number is set before the question lookup, so the lookup is made under rule
        ' 60497. AndAlso means the slab material question is looked up only for part 341.
        oRule.SetMainProperties(60497, 0, 0, 0, 0, 0)
        If PartID = 341 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV31_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV31_UnitType_SlabMaterialAnswer, RuleSections.Window, "Unit Type", "Slab Material")) = "Fiberglass" Then
            rc = GetWindowPartInstructionValue_Case417_R60497(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        ' Works the same way for rule 60646: the staining mode question is looked up only for part
        ' 343, and the rule runs only for the staining-kit answer.
        oRule.SetMainProperties(60646, 0, 0, 0, 0, 0)
        If PartID = 343 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_ColorFinish_StainingmodeAnswer", RuleVariableTypes.Question, winProps.QV47_ColorFinish_StainingmodeAnswer, RuleSections.Window, "Color / Finish", "Staining mode")) = "Staining Kit" Then
            rc = GetWindowPartInstructionValue_Case417_R60646(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 416 Then
            rc = GetWindowPartInstructionValue_Case417_R67419(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        ' Parts 75, 446 and 76 share one rule routine, which receives the same property objects as
        ' every other routine.
        If PartID = 75 OrElse PartID = 446 OrElse PartID = 76 Then
            rc = GetWindowPartInstructionValue_Case417_R68024(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 417 Then
            rc = GetWindowPartInstructionValue_Case417_R68087(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 555 Then
            rc = GetWindowPartInstructionValue_Case417_R73230(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 556 Then
            rc = GetWindowPartInstructionValue_Case417_R73232(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 569 Then
            rc = GetWindowPartInstructionValue_Case417_R76092(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 570 Then
            rc = GetWindowPartInstructionValue_Case417_R76128(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        If PartID = 605 Then
            rc = GetWindowPartInstructionValue_Case417_R85286(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oLookupAttributes)
        End If
        ' This last rule reads a window question string directly instead of calling a routine. It
        ' applies only to part 567 on a storm door product, and it replaces whatever value earlier
        ' rules produced.
        If PartID = 567 AndAlso winProps.iPType = ProductTypes.StormDoor Then
            ' The history entry is logged as a virtual-function rule, with the question group and
            ' name passed as arguments so the record shows what was read.
            found = GetWindowQuestionCurrentStringValue(oLookupAttributes, "Parts", "Part_PTODesc")
            rc = found
            '' If there is HISTORY for this part instruction, add the history entry
            Call AddHistoryLogEntryVirtualFunctionRule(87073, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartInstruction_Value, _
                "Get Question String Value (Window)", New String() {"Parts", "Part_PTODesc"})
        End If

        ' Returns the value from the last matching rule, or an empty string when none matched.
        Return rc
    End Function

End Class
