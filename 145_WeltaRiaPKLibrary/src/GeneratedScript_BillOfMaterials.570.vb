' Maps a window part's PartID to a fixed instruction-value code, STOCK1 to STOCK7 or CUSTOM1 to
' CUSTOM7, inside the partial GeneratedScript_BillOfMaterials class, which inherits
' NonCS_BillOfMaterials. The single function runs a long chain of separate If blocks, each testing
' PartID against one or more literal ids. Every block that matches sets the result and then
' records a Created history entry through AddHistoryLogEntryStandardValueRule before control falls
' through to the next block. Because the blocks are not chained with ElseIf, their order decides
' the result when an id appears in more than one block. When no block matches, the rc passed in is
' returned unchanged and nothing is logged.
Imports ZALDETIA.DataServices
Imports ZALDETIA.BusinessLogic
Imports ZALDETIA.BusinessEntities
Imports ZALDETIA.BusinessLogicInterface
Imports ZALDETIA.DataServicesInterface

Imports HistoryLogEntry = ZALDETIA.BusinessEntities.BEBomHistoryLog

Imports ObjectAttributeDictionaryEntry = System.Collections.Generic.KeyValuePair(Of Integer, String)
Imports ZALDETIA.Foundation.Utility
Imports ZALDETIA.BusinessEntities.Common

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " 753 - GetWindowPartInstructionValue R67513"

    ''' <summary>
    ''' Returns the instruction value for PartID. The incoming rc acts as the default: it is
    ''' returned untouched when PartID matches no block. AssemblyID, InstructionID and PartID are
    ''' not used in any test except PartID. They are passed straight into each history entry, so a
    ''' log record identifies the assembly, instruction and part it was made for. Since rc is ByVal,
    ''' reassigning it inside the body never changes the caller's variable; the caller only sees the
    ''' result through the return value.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case753_R67513(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPIV753) As String
        ' ReturnCode holds the code chosen by the latest matching block. The function returns rc,
        ' which every block sets to this same value, so the starting empty string never reaches
        ' the caller by itself.
        Dim ReturnCode As String = String.Empty
        ' Each test below is a standalone If, so every one is evaluated on every call. For an id
        ' that appears in only one block, such as 290, exactly one block fires: the result is
        ' STOCK1 and one history entry is written.
        If PartID = 290 Then
            ReturnCode = "STOCK1"
            ' rc is set before the logging call so that the entry records the new code, and so
            ' that the final Return rc yields it unless a later block overwrites it.
            rc = ReturnCode
            ' The first numeric argument differs from block to block and tags which rule produced
            ' the entry. rc and the trailing literal carry the same code string. The action is
            ' always Created, and the target is always WindowPartInstructionValue.
            Me.AddHistoryLogEntryStandardValueRule(69793, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK1")
        End If
        ' Ids 482 and 483 both yield CUSTOM1, but they sit in separate blocks. Each writes an
        ' entry with its own first argument, 69796 versus 69798, so the two parts can be told
        ' apart in the log by rule as well as by PartID.
        If PartID = 482 Then
            ReturnCode = "CUSTOM1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69796, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM1")
        End If
        If PartID = 483 Then
            ReturnCode = "CUSTOM1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69798, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM1")
        End If
        ' From here the blocks mostly come in pairs, a STOCKn code followed by the matching
        ' CUSTOMn code. Here 295 gives STOCK2 and the next block, 484, gives CUSTOM2.
        If PartID = 295 Then
            ReturnCode = "STOCK2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69805, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK2")
        End If
        If PartID = 484 Then
            ReturnCode = "CUSTOM2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69797, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM2")
        End If
        If PartID = 294 Then
            ReturnCode = "STOCK3"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69806, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK3")
        End If
        If PartID = 485 Then
            ReturnCode = "CUSTOM3"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69807, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM3")
        End If
        ' 291 gives STOCK1, the same code as 290 in the first block, but the entry is logged under
        ' a different first argument, 69799.
        If PartID = 291 Then
            ReturnCode = "STOCK1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69799, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK1")
        End If
        If PartID = 488 Then
            ReturnCode = "CUSTOM1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69801, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM1")
        End If
        If PartID = 380 Then
            ReturnCode = "STOCK2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69803, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK2")
        End If
        If PartID = 299 Then
            ReturnCode = "CUSTOM2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69802, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM2")
        End If
        ' 299 and 303 both give CUSTOM2, each from its own block with its own rule argument, 69802
        ' and 69804.
        If PartID = 303 Then
            ReturnCode = "CUSTOM2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69804, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM2")
        End If
        If PartID = 438 Then
            ReturnCode = "STOCK3"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(70022, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK3")
        End If
        If PartID = 487 Then
            ReturnCode = "CUSTOM3"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(70023, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM3")
        End If
        If PartID = 550 Then
            ReturnCode = "STOCK4"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(72143, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK4")
        End If
        ' With OrElse, any one of 549, 296 or 542 selects this block. All three log under the same
        ' first argument, 72144, so their entries differ only in the PartID field.
        If PartID = 549 OrElse _
             PartID = 296 OrElse _
             PartID = 542 Then
            ReturnCode = "CUSTOM4"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(72144, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM4")
        End If
        If PartID = 553 Then
            ReturnCode = "STOCK5"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(72152, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK5")
        End If
        ' Either 552 or 548 gives CUSTOM5 under one shared rule argument. The same code is also
        ' reachable later from 521, 522 and 523, under a different argument, 71720.
        If PartID = 552 OrElse _
             PartID = 548 Then
            ReturnCode = "CUSTOM5"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(72153, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM5")
        End If
        If PartID = 381 Then
            ReturnCode = "STOCK1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69808, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK1")
        End If
        If PartID = 486 Then
            ReturnCode = "CUSTOM1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69810, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM1")
        End If
        If PartID = 395 Then
            ReturnCode = "STOCK2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69811, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK2")
        End If
        ' Three ids share CUSTOM2 here under 69812. This is one of several blocks that can produce
        ' CUSTOM2, so the code alone does not identify which block fired; the first argument does.
        If PartID = 480 OrElse _
             PartID = 481 OrElse _
             PartID = 516 Then
            ReturnCode = "CUSTOM2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69812, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM2")
        End If
        If PartID = 560 Then
            ReturnCode = "STOCK1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(74207, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK1")
        End If
        If PartID = 561 Then
            ReturnCode = "CUSTOM1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(74208, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM1")
        End If
        If PartID = 285 Then
            ReturnCode = "STOCK4"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69021, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK4")
        End If
        ' 390 appears in this block and in three later ones, at 221, 257 and 273. All four match,
        ' so a call with PartID 390 writes four entries in the order CUSTOM4, CUSTOM3, CUSTOM1,
        ' CUSTOM2 and finally returns CUSTOM2. Every other id in the chain appears only once.
        If PartID = 467 OrElse _
             PartID = 474 OrElse _
             PartID = 472 OrElse _
             PartID = 471 OrElse _
             PartID = 479 OrElse _
             PartID = 476 OrElse _
             PartID = 390 Then
            ReturnCode = "CUSTOM4"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(69022, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM4")
        End If
        If PartID = 286 Then
            ReturnCode = "STOCK3"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(68997, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK3")
        End If
        ' For PartID 390 this block runs after the CUSTOM4 block above, replacing rc with CUSTOM3
        ' and adding a second entry, under 68999.
        If PartID = 466 OrElse _
             PartID = 473 OrElse _
             PartID = 470 OrElse _
             PartID = 469 OrElse _
             PartID = 477 OrElse _
             PartID = 478 OrElse _
             PartID = 390 Then
            ReturnCode = "CUSTOM3"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(68999, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM3")
        End If
        ' 544 gives STOCK5 under 90618. Its CUSTOM5 partner block covers 521, 523 and 522
        ' together.
        If PartID = 544 Then
            ReturnCode = "STOCK5"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(90618, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK5")
        End If
        If PartID = 521 OrElse _
             PartID = 523 OrElse _
             PartID = 522 Then
            ReturnCode = "CUSTOM5"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(71720, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM5")
        End If
        If PartID = 288 Then
            ReturnCode = "STOCK1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(66888, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK1")
        End If
        ' Here 390 is overwritten a third time, to CUSTOM1, alongside 403 and 468, which reach
        ' only this block.
        If PartID = 403 OrElse _
             PartID = 468 OrElse _
             PartID = 390 Then
            ReturnCode = "CUSTOM1"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(66890, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM1")
        End If
        If PartID = 287 Then
            ReturnCode = "STOCK2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(67539, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK2")
        End If
        ' This is the last block that tests 390, so its CUSTOM2 is what a call with 390 returns.
        ' Moving this block above the other three 390 blocks, or removing 390 from it, would
        ' change that result to whichever matching block then came last.
        If PartID = 421 OrElse _
             PartID = 423 OrElse _
             PartID = 424 OrElse _
             PartID = 422 OrElse _
             PartID = 390 Then
            ReturnCode = "CUSTOM2"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(67542, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM2")
        End If
        ' STOCK6, CUSTOM6, STOCK7 and CUSTOM7 are each reachable from exactly one id: 563, 565,
        ' 562 and 566 respectively.
        If PartID = 563 Then
            ReturnCode = "STOCK6"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(74243, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK6")
        End If
        If PartID = 565 Then
            ReturnCode = "CUSTOM6"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(74245, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM6")
        End If
        If PartID = 562 Then
            ReturnCode = "STOCK7"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(74246, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "STOCK7")
        End If
        ' 566 is the final test. Any id not listed anywhere above, for example 1, passes through
        ' every block without a match.
        If PartID = 566 Then
            ReturnCode = "CUSTOM7"
            rc = ReturnCode
            Me.AddHistoryLogEntryStandardValueRule(74247, rc, _
                            AssemblyID, InstructionID, PartID, _
                            -1, BomHistoryActions.Created, BomHistoryTargets.WindowPartInstructionValue, "CUSTOM7")
        End If
        ' Returns the code from the last block that matched. If none matched, it returns the rc
        ' the caller passed in, with no history entry written, so an unmatched PartID keeps
        ' whatever default the caller supplied.
        Return rc

    End Function

#End Region

End Class
