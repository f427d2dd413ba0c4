' Builds a window instruction value string for a bill-of-materials assembly by testing named
' custom conditions and joining short text tokens, logging each change through
' AddHistoryLogEntryStandardValueRule. GetWindowInstructionValue_Case532_R57516 tests two
' conditions and hands rc to R57517 and then to R57528, so when both conditions hold the second
' builder starts from the first builder's output. Each builder runs two passes over two adjacent
' condition groups. In the first pass each match replaces rc, so the last match wins. The literal
' "w" is then always appended, and the second pass appends every matching token in a fixed order.
' Every condition is read through a CF_ value and CFNotSet_ flag pair on winProps, so it is
' computed at most once per call, and the order of the checks decides when, or whether, each
' CustomCondition call happens.
Partial Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns three parts joined together: the last matching A11I519 token (or the incoming rc if
    ''' none match), then "w", then each matching A11I520 token. For example, with rc "Q", A11I519
    ''' Cfd and Cfx true and its other conditions false, and only A11I520 Clt true: the first pass
    ''' sets "DS" and then "FX", "w" gives "FXw", and HNG is appended, returning "FXwHNG". rc is
    ''' ByVal, so the caller sees only the returned string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case532_R57498(
                        ByVal AssemblyID As Integer,
                        ByVal InstructionID As Integer,
                        ByVal rc As String,
                        ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV532,
                        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) _
                        As String

        ' Holds only the token of the current step, so the history call can log that piece apart
        ' from the whole rc.
        Dim CF_Result As String = String.Empty

        ' Lazy evaluation: CustomCondition runs only while the not-set flag is True, and its
        ' result is stored before the flag is cleared. Every condition below uses this pair, so if
        ' the flag reset is dropped the condition is recomputed on each later check.
        If winProps.CFNotSet_A11I519Cfd = True Then
            winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Cfd = False
        End If
        ' In this first pass each match assigns rc outright, so a later match overwrites an
        ' earlier one; "DS" survives only if none of HNG, FX, SA or STK match afterwards.
        If winProps.CF_A11I519Cfd = True Then
            CF_Result = "DS"
            rc = CF_Result
            ' Records the step with the whole new rc and the token alone; Add marks that rc was
            ' replaced rather than extended, and each step passes its own fixed rule number.
            AddHistoryLogEntryStandardValueRule(65868, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I519Crt = True Then
            winProps.CF_A11I519Crt = CustomCondition("A11I519Crt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Crt = False
        End If
        ' Cfx is needed by the HNG test only when Crt holds, so it is computed here only in that
        ' case.
        If winProps.CF_A11I519Crt = True Then
            If winProps.CFNotSet_A11I519Cfx = True Then
                winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfx = False
            End If
        End If
        ' AndAlso keeps Cfx from being read when Crt is False, because Cfx may still be uncomputed
        ' at that point. HNG needs Cfx False and FX below needs it True, so at most one of the two
        ' can match.
        If winProps.CF_A11I519Crt = True AndAlso winProps.CF_A11I519Cfx = False Then
            CF_Result = "HNG"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65871, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Cfx if the Crt branch skipped it, so FX is still tested when Crt is False; if
        ' Cfx was already computed this block does nothing.
        If winProps.CFNotSet_A11I519Cfx = True Then
            winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Cfx = False
        End If
        If winProps.CF_A11I519Cfx = True Then
            CF_Result = "FX"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65872, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I519Csa = True Then
            winProps.CF_A11I519Csa = CustomCondition("A11I519Csa",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Csa = False
        End If
        ' Clt is computed here only when Csa holds; otherwise it is computed in the STK block
        ' below.
        If winProps.CF_A11I519Csa = True Then

            If winProps.CFNotSet_A11I519Clt = True Then
                winProps.CF_A11I519Clt = CustomCondition("A11I519Clt",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Clt = False
            End If
        End If
        ' SA in this group needs both Csa and Clt.
        If winProps.CF_A11I519Csa = True AndAlso winProps.CF_A11I519Clt = True Then
            CF_Result = "SA"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65873, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Fills in Clt when the Csa branch did not, because the STK test below depends on it.
        If winProps.CFNotSet_A11I519Clt = True Then
            winProps.CF_A11I519Clt = CustomCondition("A11I519Clt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Clt = False
        End If
        ' Cac is computed only when Clt holds, and no later block computes it, so when Clt is
        ' False the Cac condition is never evaluated in this call.
        If winProps.CF_A11I519Clt = True Then

            If winProps.CFNotSet_A11I519Cac = True Then
                winProps.CF_A11I519Cac = CustomCondition("A11I519Cac",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cac = False
            End If
        End If
        If winProps.CF_A11I519Clt = True AndAlso winProps.CF_A11I519Cac = True Then
            CF_Result = "STK"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65874, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        'Add static value 
        If True Then
            ' If True makes this step unconditional, so the result always contains "w" right after
            ' the first-pass outcome and is never empty. If rc arrived as Nothing and nothing in
            ' the first pass matched, VB string concatenation treats Nothing as empty and rc
            ' becomes "w".
            CF_Result = "w"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65870, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' From here each match appends to rc and logs Append, so tokens pile up in this order: DS,
        ' then HNG or FX, then SA, then STK, giving for example "wDSFXSTK".
        If winProps.CFNotSet_A11I520Cfd = True Then
            winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfd = False
        End If
        If winProps.CF_A11I520Cfd = True Then
            CF_Result = "DS"
            rc = rc & CF_Result
            ' Append in the history call marks that rc was extended by CF_Result rather than
            ' replaced.
            AddHistoryLogEntryStandardValueRule(65875, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I520Clt = True Then
            winProps.CF_A11I520Clt = CustomCondition("A11I520Clt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Clt = False
        End If
        ' Same guarded pattern as the first pass: Cfx is computed early only when Clt holds,
        ' because only the HNG test needs it there.
        If winProps.CF_A11I520Clt = True Then
            If winProps.CFNotSet_A11I520Cfx = True Then
                winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfx = False
            End If
        End If
        If winProps.CF_A11I520Clt = True AndAlso winProps.CF_A11I520Cfx = False Then
            CF_Result = "HNG"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65877, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Cfx if the Clt branch skipped it, so the FX test always has a computed value.
        If winProps.CFNotSet_A11I520Cfx = True Then
            winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfx = False
        End If
        If winProps.CF_A11I520Cfx = True Then
            CF_Result = "FX"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65878, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I520Csa = True Then
            winProps.CF_A11I520Csa = CustomCondition("A11I520Csa",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csa = False
        End If
        ' In this group SA pairs Csa with Crt, not with Clt as in the first pass; Crt is computed
        ' here only when Csa holds, and otherwise in the next block.
        If winProps.CF_A11I520Csa = True Then
            If winProps.CFNotSet_A11I520Crt = True Then
                winProps.CF_A11I520Crt = CustomCondition("A11I520Crt",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Crt = False
            End If
        End If
        ' Crt is a Boolean used directly here, which tests the same thing as comparing it with
        ' True.
        If winProps.CF_A11I520Csa = True AndAlso winProps.CF_A11I520Crt Then
            CF_Result = "SA"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65879, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I520Crt = True Then
            winProps.CF_A11I520Crt = CustomCondition("A11I520Crt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Crt = False
        End If
        ' STK in this group pairs Crt with Cac; Cac stays uncomputed when Crt is False.
        If winProps.CF_A11I520Crt = True Then
            If winProps.CFNotSet_A11I520Cac = True Then
                winProps.CF_A11I520Cac = CustomCondition("A11I520Cac",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cac = False
            End If
        End If
        If winProps.CF_A11I520Crt = True AndAlso winProps.CF_A11I520Cac = True Then
            CF_Result = "STK"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65880, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' The caller must use this return value, since assigning the ByVal rc does not change the
        ' caller's variable.
        Return rc

    End Function

    ''' <summary>
    ''' Chooses a builder from two conditions and returns the incoming rc unchanged when neither
    ''' holds. C3 and C4 are tested independently, not as an If/Else, so both builders can run. For
    ''' example, if R57517 returns "FXw" and R57528 then finds no A11I521 first-pass match and no
    ''' A11I522 match, the final result is "FXww".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case532_R57516(
                        ByVal AssemblyID As Integer,
                        ByVal InstructionID As Integer,
                        ByVal rc As String,
                        ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV532,
                        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) _
                        As String

        ' C3 uses the same lazy value-and-flag pair as the builders.
        If winProps.CFNotSet_A11I517C3 = True Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        If winProps.CF_A11I517C3 = True Then

            ' Replaces rc with R57517's result, which already includes or discards the incoming rc
            ' according to R57517's first pass.
            rc = GetWindowInstructionValue_Case532_R57517(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If

        ' Tested even after C3 matched, so C4 alone decides whether R57528 runs.
        If winProps.CFNotSet_A11I517C4 = True Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        If winProps.CF_A11I517C4 = True Then

            ' Passes the rc that may have been rebuilt above. Any A11I521 match in R57528's first
            ' pass discards all of R57517's output, and no match keeps it and appends another "w".
            rc = GetWindowInstructionValue_Case532_R57528(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Builds the value from group A11I520 and then group A11I521. The first pass has no DS test,
    ''' and its HNG, SA and STK pairings (Crt with not Cfx, Csa with Clt, Clt with Cac) differ from
    ''' those R57498 uses for A11I520 in its second pass. For example, with rc "ABC", A11I520 Crt
    ''' true and its other conditions false, and A11I521 Cfd true: "HNG" replaces "ABC", "w" gives
    ''' "HNGw", and DS gives "HNGwDS".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case532_R57517(
                        ByVal AssemblyID As Integer,
                        ByVal InstructionID As Integer,
                        ByVal rc As String,
                        ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV532,
                        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) _
                        As String

        Dim CF_Result As String = String.Empty

        ' The first pass opens with the HNG test; Crt is computed unconditionally because both HNG
        ' and STK read it.
        If winProps.CFNotSet_A11I520Crt = True Then
            winProps.CF_A11I520Crt = CustomCondition("A11I520Crt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Crt = False
        End If
        If winProps.CF_A11I520Crt = True Then
            If winProps.CFNotSet_A11I520Cfx = True Then
                winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfx = False
            End If
        End If
        ' A match overwrites rc entirely, so the caller's incoming value is lost.
        If winProps.CF_A11I520Crt = True AndAlso winProps.CF_A11I520Cfx = False Then
            CF_Result = "HNG"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65882, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Cfx when the Crt branch skipped it, so FX is tested whether or not Crt holds.
        If winProps.CFNotSet_A11I520Cfx = True Then
            winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfx = False
        End If
        If winProps.CF_A11I520Cfx = True Then
            CF_Result = "FX"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65885, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I520Csa = True Then
            winProps.CF_A11I520Csa = CustomCondition("A11I520Csa",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csa = False
        End If
        ' Clt is needed early only for SA, so it is computed here only when Csa holds and
        ' otherwise in the next block.
        If winProps.CF_A11I520Csa = True Then

            If winProps.CFNotSet_A11I520Clt = True Then
                winProps.CF_A11I520Clt = CustomCondition("A11I520Clt",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Clt = False
            End If
        End If
        If winProps.CF_A11I520Csa = True AndAlso winProps.CF_A11I520Clt = True Then
            CF_Result = "SA"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65886, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I520Clt = True Then
            winProps.CF_A11I520Clt = CustomCondition("A11I520Clt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Clt = False
        End If
        ' Cac is computed only if Clt holds; when Clt is False, Cac is never evaluated in this
        ' call.
        If winProps.CF_A11I520Clt = True Then

            If winProps.CFNotSet_A11I520Cac = True Then
                winProps.CF_A11I520Cac = CustomCondition("A11I520Cac",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cac = False
            End If
        End If
        If winProps.CF_A11I520Clt = True AndAlso winProps.CF_A11I520Cac = True Then
            CF_Result = "STK"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65887, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        'Add static value 
        If True Then
            ' Unconditional step, so this method's result always contains "w" between the
            ' first-pass outcome and the A11I521 tokens.
            CF_Result = "w"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65884, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I521Cfd = True Then
            winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cfd = False
        End If
        ' The second pass starts here, and from now on rc only grows; DS, when present, is always
        ' the first token after "w".
        If winProps.CF_A11I521Cfd = True Then
            CF_Result = "DS"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65903, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I521Clt = True Then
            winProps.CF_A11I521Clt = CustomCondition("A11I521Clt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Clt = False
        End If
        ' For A11I521 in this pass, HNG pairs Clt with not Cfx, and Cfx is computed early only
        ' when Clt holds.
        If winProps.CF_A11I521Clt = True Then

            If winProps.CFNotSet_A11I521Cfx = True Then
                winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfx = False
            End If
        End If
        If winProps.CF_A11I521Clt = True AndAlso winProps.CF_A11I521Cfx = False Then
            CF_Result = "HNG"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65888, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Cfx if it is still unset, so FX does not depend on Clt.
        If winProps.CFNotSet_A11I521Cfx = True Then
            winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cfx = False
        End If
        If winProps.CF_A11I521Cfx = True Then
            CF_Result = "FX"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65890, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I521Csa = True Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = False
        End If
        ' SA here pairs Csa with Crt, so Crt is computed early only when Csa holds.
        If winProps.CF_A11I521Csa = True Then
            If winProps.CFNotSet_A11I521Crt = True Then
                winProps.CF_A11I521Crt = CustomCondition("A11I521Crt",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Crt = False
            End If
        End If
        If winProps.CF_A11I521Csa = True AndAlso winProps.CF_A11I521Crt Then
            CF_Result = "SA"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65891, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Crt when the Csa branch skipped it, because the STK test below needs it.
        If winProps.CFNotSet_A11I521Crt = True Then
            winProps.CF_A11I521Crt = CustomCondition("A11I521Crt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Crt = False
        End If
        If winProps.CF_A11I521Crt = True Then
            If winProps.CFNotSet_A11I521Cac = True Then
                winProps.CF_A11I521Cac = CustomCondition("A11I521Cac",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cac = False
            End If
        End If
        ' STK needs both Crt and Cac; with SA also matching, the tail becomes, for example,
        ' "SASTK".
        If winProps.CF_A11I521Crt = True AndAlso winProps.CF_A11I521Cac = True Then
            CF_Result = "STK"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65892, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Returns the combined string; the caller assigns it back to its own rc.
        Return rc

    End Function


    ''' <summary>
    ''' Builds the value from group A11I521 and then group A11I522, following the same two-pass
    ''' shape and pairings as R57517. When R57516 calls both builders, rc here may already hold
    ''' R57517's output, which any first-pass match below discards. For example, with rc "FXw" and
    ''' only A11I522 Cfx true: no first-pass match keeps "FXw", "w" gives "FXww", and FX gives
    ''' "FXwwFX".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case532_R57528(
                        ByVal AssemblyID As Integer,
                        ByVal InstructionID As Integer,
                        ByVal rc As String,
                        ByVal oRule As NonCS_BillOfMaterials.BOMRule,
                        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV532,
                        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) _
                        As String

        Dim CF_Result As String = String.Empty


        ' The HNG test needs Crt, so it is computed first; Cfx is computed early only when Crt
        ' holds.
        If winProps.CFNotSet_A11I521Crt = True Then
            winProps.CF_A11I521Crt = CustomCondition("A11I521Crt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Crt = False
        End If
        If winProps.CF_A11I521Crt = True Then
            If winProps.CFNotSet_A11I521Cfx = True Then
                winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfx = False
            End If
        End If
        ' AndAlso stops Cfx from being read while Crt is False, because Cfx may still be
        ' uncomputed.
        If winProps.CF_A11I521Crt = True AndAlso winProps.CF_A11I521Cfx = False Then
            CF_Result = "HNG"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65894, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Cfx when it is still unset, so the FX test does not depend on Crt.
        If winProps.CFNotSet_A11I521Cfx = True Then
            winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cfx = False
        End If
        If winProps.CF_A11I521Cfx = True Then
            CF_Result = "FX"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65896, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I521Csa = True Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = False
        End If
        ' SA in this pass pairs Csa with Clt; Clt is computed here only when Csa holds.
        If winProps.CF_A11I521Csa = True Then

            If winProps.CFNotSet_A11I521Clt = True Then
                winProps.CF_A11I521Clt = CustomCondition("A11I521Clt",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Clt = False
            End If
        End If
        If winProps.CF_A11I521Csa = True AndAlso winProps.CF_A11I521Clt = True Then
            CF_Result = "SA"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65897, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Clt if the Csa branch skipped it, because STK below reads it.
        If winProps.CFNotSet_A11I521Clt = True Then
            winProps.CF_A11I521Clt = CustomCondition("A11I521Clt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Clt = False
        End If
        If winProps.CF_A11I521Clt = True Then

            If winProps.CFNotSet_A11I521Cac = True Then
                winProps.CF_A11I521Cac = CustomCondition("A11I521Cac",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cac = False
            End If
        End If
        ' STK needs Clt and Cac; Cac is left uncomputed whenever Clt is False.
        If winProps.CF_A11I521Clt = True AndAlso winProps.CF_A11I521Cac = True Then
            CF_Result = "STK"
            rc = CF_Result
            AddHistoryLogEntryStandardValueRule(65898, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        'Add static value 
        If True Then
            ' Always appended, so even with nothing matched the result ends with "w" added to
            ' whatever rc came in.
            CF_Result = "w"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65899, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I522Cfd = True Then
            winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cfd = False
        End If
        ' The A11I522 pass begins here; its matches append in the order DS, HNG or FX, SA, STK.
        If winProps.CF_A11I522Cfd = True Then
            CF_Result = "DS"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65902, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I522Clt = True Then
            winProps.CF_A11I522Clt = CustomCondition("A11I522Clt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Clt = False
        End If
        ' Cfx is computed early only when Clt holds, because only HNG needs it at this point.
        If winProps.CF_A11I522Clt = True Then
            If winProps.CFNotSet_A11I522Cfx = True Then
                winProps.CF_A11I522Cfx = CustomCondition("A11I522Cfx",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cfx = False
            End If
        End If
        If winProps.CF_A11I522Clt = True AndAlso winProps.CF_A11I522Cfx = False Then
            CF_Result = "HNG"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65900, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Computes Cfx when the Clt branch skipped it, so FX is tested in every case.
        If winProps.CFNotSet_A11I522Cfx = True Then
            winProps.CF_A11I522Cfx = CustomCondition("A11I522Cfx",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cfx = False
        End If
        If winProps.CF_A11I522Cfx = True Then
            CF_Result = "FX"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65904, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I522Csa = True Then
            winProps.CF_A11I522Csa = CustomCondition("A11I522Csa",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csa = False
        End If
        ' SA here pairs Csa with Crt; Crt is computed in the next block if Csa is False.
        If winProps.CF_A11I522Csa = True Then
            If winProps.CFNotSet_A11I522Crt = True Then
                winProps.CF_A11I522Crt = CustomCondition("A11I522Crt",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Crt = False
            End If
        End If
        ' The explicit = True on Crt tests the same thing as the bare Boolean used for SA in the
        ' other second passes.
        If winProps.CF_A11I522Csa = True AndAlso winProps.CF_A11I522Crt = True Then
            CF_Result = "SA"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65905, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        If winProps.CFNotSet_A11I522Crt = True Then
            winProps.CF_A11I522Crt = CustomCondition("A11I522Crt",
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Crt = False
        End If
        ' Cac is computed only when Crt holds; otherwise STK cannot match and Cac stays
        ' uncomputed.
        If winProps.CF_A11I522Crt = True Then
            If winProps.CFNotSet_A11I522Cac = True Then
                winProps.CF_A11I522Cac = CustomCondition("A11I522Cac",
                    New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cac = False
            End If
        End If
        If winProps.CF_A11I522Crt = True AndAlso winProps.CF_A11I522Cac = True Then
            CF_Result = "STK"
            rc = rc & CF_Result
            AddHistoryLogEntryStandardValueRule(65906, rc, AssemblyID, InstructionID, -1, -1,
                NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Val,
                CF_Result)
        End If

        ' Returns the full string, which R57516 passes back to its caller as the final value.
        Return rc

    End Function


End Class
