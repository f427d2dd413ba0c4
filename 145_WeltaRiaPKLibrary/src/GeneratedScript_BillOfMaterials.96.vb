' Each function decides whether one part stays in an assembly's bill of materials for a given
' window. Each returns True when all of its rules pass; each failed rule sets the result to False
' and logs a history entry marked as a removed part, giving the rule number, assembly ID and part
' ID. Every case builds a new WindowInfo wrapper over the source window and tests its series ID,
' question answers and named custom conditions. A custom condition is computed through
' CustomCondition only while its CFNotSet flag is still set, then stored on the wrapper with the
' flag cleared, so later reads in the same call reuse it. Some cases pass the wrapper and the
' running result to a helper that applies a second rule only to certain series.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports WeltaRia.ImportExportLibrary
Imports WeltaRia.PKLibrary.CalcScript

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CS Assembly BOM Filtering - Generated Code"
    ''' <summary>
    ''' Keeps the part only when the footlock answer matches one of the two listed strings and the
    ''' AcI631Cmo custom condition is true. The two rules are checked independently, so a part that
    ''' fails both logs two entries, under 90708 and 69914.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case492(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        ' Starts at True and is only ever lowered to False below, so the order of the rules
        ' changes only the order of the log entries, not the result.
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE492(currentWindow)

        ' The part is dropped only when the answer equals neither string. For example, an answer
        ' of "Footlock White" fails both comparisons and is removed under rule 90708.
        If Not (winProps.QV2_Hardware_FootlockAnswer = "Footlock") AndAlso Not (winProps.QV2_Hardware_FootlockAnswer = "Footlock Black") Then
            rc = False
            ' rc is already False when passed here, so the logged entry carries the rejected
            ' result. Every call in this region passes -1 in the same two argument positions and
            ' the same Removed/Part pair.
            AddHistoryLogEntryFilterRule(90708, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        ' Lazy-evaluation guard: CustomCondition runs only the first time this condition is needed
        ' on this wrapper. Clearing the flag afterwards is what makes later reads use the stored
        ' value instead of evaluating again.
        If winProps.CFNotSet_AcI631Cmo Then
            ' A new parameter object wrapping the original SourceWindow is built for each
            ' evaluation; only the Boolean result is kept on the wrapper.
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        ' Runs even if the footlock rule has already failed, so this rule can add a second log
        ' entry for the same part.
        If Not winProps.CF_AcI631Cmo Then
            rc = False
            AddHistoryLogEntryFilterRule(69914, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case481(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE481(currentWindow)

        ' Only series 1 is dropped here; every other series ID keeps the part.
        If winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(69232, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case487(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE487(currentWindow)

        ' The inverse of the series rule in Case481: every series except 1 is removed. For
        ' example, series 18 fails here under rule 72133 and is then still checked against the
        ' material rule below.
        If Not winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(72133, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        ' Requires an exact match with this one answer string. Any other answer, including one
        ' that was never set, removes the part under rule 69279, independently of the series rule
        ' above.
        If Not winProps.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
            rc = False
            AddHistoryLogEntryFilterRule(69279, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case486(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE486(currentWindow)

        ' Same shape as Case484, with different rule numbers: series 18 or 1 is removed, and a
        ' part in any other series still has to pass the material check.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(69241, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        If Not winProps.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
            rc = False
            AddHistoryLogEntryFilterRule(69278, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case485(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE485(currentWindow)

        ' Seven series IDs lead to removal, and all other series keep the part. Because OrElse
        ' short-circuits, the comparisons stop at the first match; they have no side effects, so
        ' their order does not matter.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 22 Then
            rc = False
            AddHistoryLogEntryFilterRule(69242, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case484(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE484(currentWindow)

        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(69243, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        If Not winProps.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
            rc = False
            AddHistoryLogEntryFilterRule(69277, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case488(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE488(currentWindow)

        ' Drops the part for series 18 or 1. This is the only rule in this case, so the result
        ' depends on nothing but the series ID.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(69268, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case477(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE477(currentWindow)

        ' The two series tests that follow are exact complements. Exactly one of them fires:
        ' series outside {4, 5, 22, 21} are removed under 69027, and series inside the set go to
        ' the helper. For example, series 22 skips this block and reaches the helper with rc still
        ' True.
        If Not (winProps.iSeriesID = 4) AndAlso Not (winProps.iSeriesID = 5) AndAlso Not (winProps.iSeriesID = 22) AndAlso Not (winProps.iSeriesID = 21) Then
            rc = False
            AddHistoryLogEntryFilterRule(69027, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21 Then
            ' The helper receives the same wrapper, so any custom condition it caches stays on
            ' that object. Its return value replaces rc, so a False from the helper becomes this
            ' function's result.
            rc = CSAssemblyPartFiltering_Case477_R69046(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Second-stage rule for Case477. It removes the part under 69045 when the
    ''' StockPartSartsWith286|R custom condition is false. The condition name is passed to
    ''' CustomCondition exactly as written, and because of the gating in Case477 it is evaluated
    ''' only for series 4, 5, 21 and 22.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case477_R69046(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE477) As Boolean
        If winProps.CFNotSet_StockPartSartsWith286R Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        If Not winProps.CF_StockPartSartsWith286R Then
            rc = False
            AddHistoryLogEntryFilterRule(69045, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Let A be the 285|R condition, B be AcI820Cms and C be AcI821Cfx. The blocks below work out
    ''' to removal when A is false, B is false or C is true. The part is therefore kept only when A
    ''' and B are true and C is false.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case479(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE479(currentWindow)
        Dim cond As Boolean

        If winProps.CFNotSet_StockPartSartsWith285R Then
            winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_StockPartSartsWith285R = False
        End If
        ' First group, part one: removal already holds if A is false, and the rest of the group is
        ' skipped.
        cond = Not winProps.CF_StockPartSartsWith285R
        ' Reached only when A is true. Here cond becomes Not B, and the nested re-read of A
        ' (already cached as True) leaves it unchanged. After this group, cond is (Not A) Or (Not
        ' B).
        If Not cond Then
            If winProps.CFNotSet_AcI820Cms Then
                winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI820Cms = False
            End If
            cond = Not winProps.CF_AcI820Cms
            If cond Then
                If winProps.CFNotSet_StockPartSartsWith285R Then
                    winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_StockPartSartsWith285R = False
                End If
                cond = winProps.CF_StockPartSartsWith285R
            End If
        End If
        ' Second group, reached only when A and B are both true. It is an AND chain, C And B And
        ' A, evaluated in that order. B and A are already cached as True, so the result equals C.
        If Not cond Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            cond = winProps.CF_AcI821Cfx
            ' Each link of the chain is evaluated only if the previous one was true. For example,
            ' with C false the chain stops there, cond stays False and the part is kept.
            If cond Then
                If winProps.CFNotSet_AcI820Cms Then
                    winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI820Cms = False
                End If
                cond = winProps.CF_AcI820Cms
            End If
            If cond Then
                If winProps.CFNotSet_StockPartSartsWith285R Then
                    winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_StockPartSartsWith285R = False
                End If
                cond = winProps.CF_StockPartSartsWith285R
            End If
        End If
        ' Worked example: A = True, B = True, C = True. The first group gives False, the second
        ' gives True, and the part is removed under rule 69053.
        If cond Then
            rc = False
            AddHistoryLogEntryFilterRule(69053, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Same structure as Case479, with A being the 286|R condition, B being AcI819Cms and C being
    ''' AcI821Cfx. The part is removed when A is false, B is false or C is true, all under the
    ''' single rule 69054.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case478(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE478(currentWindow)
        Dim cond As Boolean

        If winProps.CFNotSet_StockPartSartsWith286R Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        ' If A is false, cond is True and the part is removed without B or C ever being evaluated.
        cond = Not winProps.CF_StockPartSartsWith286R
        ' Reached with A true: cond becomes Not B, and re-reading the cached A does not change it.
        ' After this group, cond is (Not A) Or (Not B).
        If Not cond Then
            If winProps.CFNotSet_AcI819Cms Then
                winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI819Cms = False
            End If
            cond = Not winProps.CF_AcI819Cms
            If cond Then
                If winProps.CFNotSet_StockPartSartsWith286R Then
                    winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_StockPartSartsWith286R = False
                End If
                cond = winProps.CF_StockPartSartsWith286R
            End If
        End If
        ' Reached only when A and B are true. The chain A, then B, then C reduces to the value of
        ' C, because the first two are already cached as True.
        If Not cond Then
            If winProps.CFNotSet_StockPartSartsWith286R Then
                winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_StockPartSartsWith286R = False
            End If
            cond = winProps.CF_StockPartSartsWith286R
            If cond Then
                If winProps.CFNotSet_AcI819Cms Then
                    winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI819Cms = False
                End If
                cond = winProps.CF_AcI819Cms
            End If
            If cond Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                cond = winProps.CF_AcI821Cfx
            End If
        End If
        ' Example: A = True, B = True, C = False. Both groups give False, so rc stays True and
        ' nothing is logged.
        If cond Then
            rc = False
            AddHistoryLogEntryFilterRule(69054, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case482(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE482(currentWindow)

        ' Drops the part for series 1 or 18. This is the only rule in this case.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(69229, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case483(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE483(currentWindow)

        ' Same single series rule as Case482 and Case480, logged under its own rule number.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(69230, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case480(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE480(currentWindow)

        ' Series 18 or 1 removes the part under 69231. Any other series keeps it.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(69231, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case467(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE467(currentWindow)

        ' Series 18 or 1 removes the part under 68870, which is the whole rule set for this case.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(68870, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case471(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE471(currentWindow)

        ' The series rule is checked first, but it does not stop the custom-condition rule below
        ' from running and logging its own entry.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(68925, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        ' AcI823Cr is evaluated for every series, even one already removed by the series rule
        ' above.
        If winProps.CFNotSet_AcI823Cr Then
            winProps.CF_AcI823Cr = CustomCondition("AcI823Cr", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI823Cr = False
        End If
        If Not winProps.CF_AcI823Cr Then
            rc = False
            AddHistoryLogEntryFilterRule(68926, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case470(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE470(currentWindow)

        ' Mirrors Case471 with the AcI823Cl condition: the series rule is logged under 68927 and
        ' the condition rule under 68928.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(68927, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        If winProps.CFNotSet_AcI823Cl Then
            winProps.CF_AcI823Cl = CustomCondition("AcI823Cl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI823Cl = False
        End If
        ' A false AcI823Cl result removes the part whatever the series ID is. A part in series 1
        ' with this condition false logs both entries.
        If Not winProps.CF_AcI823Cl Then
            rc = False
            AddHistoryLogEntryFilterRule(68928, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case473(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE473(currentWindow)
        Dim cond As Boolean

        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(68941, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        ' The block works out to (series 4 And P) Or (series 22 And P), where P is the 286|PPSF
        ' condition. P is evaluated only when the series is 4 or 22. For example, series 5 never
        ' triggers a CustomCondition call and keeps the part under this rule.
        cond = winProps.iSeriesID = 4
        If cond Then
            If winProps.CFNotSet_StockPartEndsWith286PPSF Then
                winProps.CF_StockPartEndsWith286PPSF = CustomCondition("StockPartEndsWith286|PPSF", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_StockPartEndsWith286PPSF = False
            End If
            cond = winProps.CF_StockPartEndsWith286PPSF
        End If
        ' Runs only when the first pair is false. With series 4 and P false, the series is not 22,
        ' so cond stays False. P is then already cached, so any later read would not evaluate it
        ' again.
        If Not cond Then
            cond = winProps.iSeriesID = 22
            If cond Then
                If winProps.CFNotSet_StockPartEndsWith286PPSF Then
                    winProps.CF_StockPartEndsWith286PPSF = CustomCondition("StockPartEndsWith286|PPSF", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_StockPartEndsWith286PPSF = False
                End If
                cond = winProps.CF_StockPartEndsWith286PPSF
            End If
        End If
        ' Example: series 22 with P true. The first pair is false, the second is true, and the
        ' part is removed under 86830. Series 1 or 18 never reaches this rule as true, because
        ' they are neither 4 nor 22.
        If cond Then
            rc = False
            AddHistoryLogEntryFilterRule(86830, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case472(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE472(currentWindow)
        Dim cond As Boolean

        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(68942, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        ' Same two-pair structure as Case473, using the 285|PSF condition and rule 86829. The part
        ' is removed only for series 4 or 22 when that condition is true.
        cond = winProps.iSeriesID = 4
        If cond Then
            If winProps.CFNotSet_StockPartEndsWith285PSF Then
                winProps.CF_StockPartEndsWith285PSF = CustomCondition("StockPartEndsWith285|PSF", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_StockPartEndsWith285PSF = False
            End If
            cond = winProps.CF_StockPartEndsWith285PSF
        End If
        If Not cond Then
            cond = winProps.iSeriesID = 22
            If cond Then
                If winProps.CFNotSet_StockPartEndsWith285PSF Then
                    winProps.CF_StockPartEndsWith285PSF = CustomCondition("StockPartEndsWith285|PSF", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_StockPartEndsWith285PSF = False
                End If
                cond = winProps.CF_StockPartEndsWith285PSF
            End If
        End If
        ' A part in series 1 or 18 was already removed under 68942 above; this rule cannot add a
        ' second entry, because it requires series 4 or 22.
        If cond Then
            rc = False
            AddHistoryLogEntryFilterRule(86829, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case476(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32) As Boolean
        Dim rc As Boolean = True
        Dim currentWindow As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE476(currentWindow)

        ' The same split as Case477, with the set listed in a different order. Series outside {5,
        ' 4, 21, 22} are removed under 69026, and series inside the set are passed to the helper
        ' below, so exactly one branch runs.
        If Not (winProps.iSeriesID = 5) AndAlso Not (winProps.iSeriesID = 4) AndAlso Not (winProps.iSeriesID = 21) AndAlso Not (winProps.iSeriesID = 22) Then
            rc = False
            AddHistoryLogEntryFilterRule(69026, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            ' rc is always still True here, because the removal rule above excludes exactly these
            ' series. The helper's result therefore decides the outcome on its own.
            rc = CSAssemblyPartFiltering_Case476_R69048(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Second-stage rule for Case476. The part is removed under 69047 when the 285|R custom
    ''' condition is false, and the helper returns the updated rc, which the caller passes through
    ''' as its result.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case476_R69048(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE476) As Boolean
        If winProps.CFNotSet_StockPartSartsWith285R Then
            winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_StockPartSartsWith285R = False
        End If
        If Not winProps.CF_StockPartSartsWith285R Then
            rc = False
            AddHistoryLogEntryFilterRule(69047, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If

        Return rc
    End Function
#End Region
End Class
