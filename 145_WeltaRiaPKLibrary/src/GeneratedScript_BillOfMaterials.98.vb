' Decides, for several window case numbers, whether a part in a given assembly stays in the bill
' of materials. Each CaseNNN entry point starts with rc = True, builds a WindowInfo_WNPE object
' from the source window, and passes rc and that object down a chain of rule methods. Each rule
' method takes the current rc and returns it, setting it to False and calling
' AddHistoryLogEntryFilterRule with a rule number when its condition matches. Later rules receive
' the earlier result, so call order decides which exclusions are logged, and one part can collect
' several log entries. The Case390 chain also caches custom-condition results on winProps through
' CFNotSet flags, so each condition is evaluated at most once per winProps object.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Excludes the part when assembly 193 meets a "Right" operating-panel answer or assembly 194
    ''' meets a "Left" one, and otherwise returns the incoming rc unchanged. The sides are the
    ''' reverse of the Case449 horizontal rule. For example, AssemblyID 193 with "Left Operating
    ''' Panel (Exterior View)" keeps rc as passed in.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case451_R68586(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE451) As Boolean
        ' The string comparisons are exact, so any other spelling or casing of the answer does not
        ' match and leaves rc as it is.
        If ((AssemblyID = 193 _
            AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") _
            OrElse (AssemblyID = 194 _
            AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)")) Then

            rc = False

            ' Logs the exclusion under rule 68585 with the part as target; the -1 arguments fill
            ' the history slots this rule does not use.
            AddHistoryLogEntryFilterRule(68585, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 449 entry point. Parts start as included, and the result depends on the series ID and
    ''' then on the nested rules for that series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        ' Builds the per-call window snapshot, and every nested Case449 rule reads its answers
        ' from this one instance.
        Dim winProps As New WindowInfo_WNPE449(SourceWindow)


        ' Series 19 and 24 go through the product-type rules. The next block is their exact
        ' complement, so exactly one of the two blocks runs.
        If winProps.iSeriesID = 19 OrElse _
            winProps.iSeriesID = 24 Then

            rc = CSAssemblyPartFiltering_Case449_R68830(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        ' Any other series excludes every part of this case outright, with no assembly or answer
        ' test.
        If (Not (winProps.iSeriesID = 19)) AndAlso _
            (Not (winProps.iSeriesID = 24)) Then


            rc = False

            AddHistoryLogEntryFilterRule(68829, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes on base product type to the horizontal, vertical or L-shape mullion rules. The three
    ''' types are distinct values, so at most one branch runs, and an unmatched type returns rc
    ''' unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R68830(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean

        If winProps.iBasePType = ProductTypes.OperatingPanelFrame_Horizontal Then

            rc = CSAssemblyPartFiltering_Case449_R68588(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If winProps.iBasePType = ProductTypes.OperatingPanelFrame_Vertical Then

            rc = CSAssemblyPartFiltering_Case449_R68592(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If winProps.iBasePType = ProductTypes.Mullion_Horizontal_Vertical_LShape Then

            rc = CSAssemblyPartFiltering_Case449_R89972(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Horizontal operating-panel frame: excludes assembly 193 for a "Left" answer and assembly 194
    ''' for a "Right" answer.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R68588(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean
        ' AndAlso binds tighter than OrElse, but the explicit parentheses make each assembly pair
        ' with its own side answer.
        If ((AssemblyID = 193 _
            AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") _
            OrElse (AssemblyID = 194 _
            AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)")) Then

            rc = False

            AddHistoryLogEntryFilterRule(68587, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Vertical operating-panel frame: sends assemblies 193, 195 and 194 to their own centre-panel
    ''' rules. Any other assembly ID passes through with rc unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R68592(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean

        If AssemblyID = 193 Then

            rc = CSAssemblyPartFiltering_Case449_R89974(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If AssemblyID = 195 Then

            rc = CSAssemblyPartFiltering_Case449_R89976(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If AssemblyID = 194 Then

            rc = CSAssemblyPartFiltering_Case449_R89978(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assembly 193 is kept only when the answer is exactly "Center Panel Operating Right"; any
    ''' other answer, including "Center Panel Operating Left", excludes it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R89974(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean
        If winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then
            rc = False
            AddHistoryLogEntryFilterRule(89973, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assembly 195 is excluded when the panel operates from the centre on either side, and kept
    ''' for any other answer.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R89976(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean
        If winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse _
winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            rc = False

            AddHistoryLogEntryFilterRule(89977, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assembly 194 is kept only for "Center Panel Operating Left", which mirrors the rule for
    ''' assembly 193.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R89978(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean
        If winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" Then
            rc = False

            AddHistoryLogEntryFilterRule(89979, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For the L-shape mullion type, assemblies 196 and 197 are always excluded, whatever the panel
    ''' answer. Other assemblies are untouched.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case449_R89972(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE449) As Boolean
        If AssemblyID = 197 OrElse _
            AssemblyID = 196 Then

            rc = False

            AddHistoryLogEntryFilterRule(68603, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 450 entry point, built the same way as Case 449: series 19 or 24 goes to the
    ''' product-type rules, and any other series excludes the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNPE450(SourceWindow)


        ' The two series blocks are complementary, so rc is either shaped by the nested rules or
        ' set to False, never both.
        If winProps.iSeriesID = 19 OrElse _
            winProps.iSeriesID = 24 Then

            rc = CSAssemblyPartFiltering_Case450_R68831(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If (Not (winProps.iSeriesID = 19)) AndAlso _
            (Not (winProps.iSeriesID = 24)) Then


            rc = False

            AddHistoryLogEntryFilterRule(68832, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Same three-way product-type routing as Case 449, but each branch applies Case 450's own
    ''' assembly and answer rules.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R68831(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean

        If winProps.iBasePType = ProductTypes.OperatingPanelFrame_Horizontal Then

            rc = CSAssemblyPartFiltering_Case450_R68590(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If winProps.iBasePType = ProductTypes.OperatingPanelFrame_Vertical Then

            rc = CSAssemblyPartFiltering_Case450_R89987(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If winProps.iBasePType = ProductTypes.Mullion_Horizontal_Vertical_LShape Then

            rc = CSAssemblyPartFiltering_Case450_R89988(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Horizontal frame for Case 450: assembly 193 goes with a "Right" answer and 194 with a "Left"
    ''' answer, which is the reverse of Case 449.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R68590(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean
        If ((AssemblyID = 193 _
            AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") _
            OrElse (AssemblyID = 194 _
            AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)")) Then

            rc = False

            AddHistoryLogEntryFilterRule(68589, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Vertical frame for Case 450: assemblies 193, 195 and 194 each get a centre-panel rule, and
    ''' other assemblies pass through.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R89987(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean

        If AssemblyID = 193 Then

            rc = CSAssemblyPartFiltering_Case450_R89982(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If AssemblyID = 195 Then

            rc = CSAssemblyPartFiltering_Case450_R89983(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If AssemblyID = 194 Then

            rc = CSAssemblyPartFiltering_Case450_R89985(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assembly 193 is excluded for either centre-operating answer. For example, "Center Panel
    ''' Operating Right" gives False, and any non-centre answer keeps rc.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R89982(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean
        If winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse _
winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            rc = False

            AddHistoryLogEntryFilterRule(89981, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assembly 195 is the inverse of the 193 rule: it is kept only for the two centre-operating
    ''' answers and excluded for everything else.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R89983(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean
        If winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then

            rc = False

            AddHistoryLogEntryFilterRule(89984, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assembly 194 uses the same test as assembly 193 but logs under its own rule number, 89986.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R89985(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean
        If winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse _
winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            rc = False

            AddHistoryLogEntryFilterRule(89986, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For the L-shape mullion type, Case 450 drops assemblies 193 and 194, whereas Case 449 drops
    ''' 196 and 197 here.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case450_R89988(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE450) As Boolean
        If AssemblyID = 193 OrElse _
AssemblyID = 194 Then

            rc = False

            AddHistoryLogEntryFilterRule(68602, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 448 applies two independent checks in sequence, and both can fire and log for the same
    ''' part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case448(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNPE448(SourceWindow)


        ' Applies only to assembly 195 on a vertical operating-panel frame, which is dropped
        ' unless the answer is one of the two centre-operating values.
        If AssemblyID = 195 AndAlso _
        winProps.iBasePType = ProductTypes.OperatingPanelFrame_Vertical AndAlso _
       winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
       winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then

            rc = False

            AddHistoryLogEntryFilterRule(89991, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If


        ' Runs regardless of the first check's outcome. A series other than 19 or 24 excludes the
        ' part and adds a second log entry if 89991 already fired.
        If (Not (winProps.iSeriesID = 19)) AndAlso _
            (Not (winProps.iSeriesID = 24)) Then


            rc = False

            AddHistoryLogEntryFilterRule(68835, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)

        End If

        Return rc
    End Function
    ''' <summary>
    ''' Case 460 keeps the part only for the four listed garden door models. An empty or unlisted
    ''' answer fails all four inequality tests and excludes it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case460(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNPE460(SourceWindow)


        If winProps.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso _
            winProps.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso _
            winProps.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso _
            winProps.QV2_Garden_DoorModelAnswer <> "Round Top" Then


            rc = False

            AddHistoryLogEntryFilterRule(68670, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 461 keeps the part only when the garden door model is exactly "Round Top".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case461(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNPE461(SourceWindow)


        If winProps.QV2_Garden_DoorModelAnswer <> "Round Top" Then


            rc = False

            AddHistoryLogEntryFilterRule(68695, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 390 runs two independent branches in order. The first tests sPType and the second tests
    ''' sBasePType, so both can run for the same window.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case390(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNPE390(SourceWindow)


        ' The null-or-empty guard prevents IndexOf being called on a null string. The match is a
        ' case-insensitive substring search, so "sliding" anywhere in the value qualifies.
        If (Not String.IsNullOrEmpty(winProps.sPType)) AndAlso _
            winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then

            rc = CSAssemblyPartFiltering_Case390_R70644(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        ' Taken when sBasePType is null, empty, or lacks "Sliding". For example, an empty
        ' sBasePType routes here, and so does a "Sliding" sPType paired with a non-sliding base
        ' type.
        If Not ((Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso _
            winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then

            rc = CSAssemblyPartFiltering_Case390_R70356(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies two rule groups in sequence. The first excludes on any of three custom conditions,
    ''' and the second goes to the series rule when the glazing answer calls for it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case390_R70644(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE390) As Boolean
        ' Lazy cache: the custom condition is computed only when its NotSet flag is still raised,
        ' and the flag is cleared afterwards, so later reads on this winProps reuse the stored
        ' value.
        If winProps.CFNotSet_AcI755Cmts Then
            winProps.CF_AcI755Cmts = CustomCondition("AcI755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI755Cmts = False
        End If

        Dim conditionMet As Boolean = winProps.CF_AcI755Cmts

        ' The OrElse chain is written out by hand so that each later custom condition is computed
        ' only when the earlier ones were False, for example Cpto only after Cmts came back False.
        If Not conditionMet Then
            If winProps.CFNotSet_AcI755Cpto Then
                winProps.CF_AcI755Cpto = CustomCondition("AcI755Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755Cpto = False
            End If
            conditionMet = winProps.CF_AcI755Cpto
        End If

        If Not conditionMet Then
            If winProps.CFNotSet_AcI755CDNO Then
                winProps.CF_AcI755CDNO = CustomCondition("AcI755CDNO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CDNO = False
            End If
            conditionMet = winProps.CF_AcI755CDNO
        End If

        ' An exclusion here does not end the method; rc stays False and the glazing check below
        ' still runs and can add its own log entry.
        If conditionMet Then

            rc = False

            AddHistoryLogEntryFilterRule(67885, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        ' conditionMet is reused for an unrelated test, and its previous custom-condition result
        ' is overwritten at this point.
        conditionMet = (winProps.QV2_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
          OrElse winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" _
          OrElse winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single")

        ' "Thermo Exterior Single Interior" is the only other answer that can qualify, and only
        ' when the interior-row custom condition holds. That condition is fetched lazily and only
        ' for this answer.
        If Not conditionMet AndAlso _
            winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            conditionMet = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If

        ' For example, with "Thermo Exterior Single Interior" and the interior-row condition True,
        ' the part goes to the series rule, and series 1 or 18 then excludes it.
        If conditionMet Then

            rc = CSAssemblyPartFiltering_Case390_R68364(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Limits the unconditional exclusion below to series 1 and 18; any other series returns rc
    ''' unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case390_R68364(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE390) As Boolean
        If winProps.iSeriesID = 1 OrElse _
            winProps.iSeriesID = 18 Then

            rc = CSAssemblyPartFiltering_Case390_R68365(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' The If True block means that reaching this method always sets rc to False and logs rule
    ''' 68363.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case390_R68365(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE390) As Boolean
        If True Then

            rc = False

            AddHistoryLogEntryFilterRule(68363, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For a non-sliding base type, only the listed assembly IDs are passed to the next rule, and
    ''' every other assembly returns rc unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case390_R70356(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE390) As Boolean
        ' The list is not in numeric order, but the order does not affect the result because
        ' OrElse stops at the first ID that matches.
        If AssemblyID = 167 OrElse _
            AssemblyID = 73 OrElse _
            AssemblyID = 18 OrElse _
            AssemblyID = 235 OrElse _
            AssemblyID = 236 OrElse _
            AssemblyID = 237 OrElse _
            AssemblyID = 238 OrElse _
            AssemblyID = 36 OrElse _
            AssemblyID = 239 OrElse _
            AssemblyID = 240 OrElse _
            AssemblyID = 241 OrElse _
            AssemblyID = 242 OrElse _
            AssemblyID = 37 OrElse _
            AssemblyID = 243 OrElse _
            AssemblyID = 244 OrElse _
            AssemblyID = 245 OrElse _
            AssemblyID = 246 OrElse _
            AssemblyID = 38 OrElse _
            AssemblyID = 247 OrElse _
            AssemblyID = 248 OrElse _
            AssemblyID = 249 OrElse _
            AssemblyID = 250 OrElse _
            AssemblyID = 61 OrElse _
            AssemblyID = 251 OrElse _
            AssemblyID = 252 OrElse _
            AssemblyID = 253 OrElse _
            AssemblyID = 254 OrElse _
            AssemblyID = 259 OrElse _
            AssemblyID = 255 OrElse _
            AssemblyID = 256 OrElse _
            AssemblyID = 257 OrElse _
            AssemblyID = 258 OrElse _
            AssemblyID = 264 OrElse _
            AssemblyID = 260 OrElse _
            AssemblyID = 261 OrElse _
            AssemblyID = 262 OrElse _
            AssemblyID = 263 OrElse _
            AssemblyID = 269 OrElse _
            AssemblyID = 265 OrElse _
            AssemblyID = 266 OrElse _
            AssemblyID = 267 OrElse _
            AssemblyID = 268 OrElse _
            AssemblyID = 274 OrElse _
            AssemblyID = 270 OrElse _
            AssemblyID = 271 OrElse _
            AssemblyID = 272 OrElse _
            AssemblyID = 273 OrElse _
            AssemblyID = 279 OrElse _
            AssemblyID = 275 OrElse _
            AssemblyID = 276 OrElse _
            AssemblyID = 277 OrElse _
            AssemblyID = 278 Then

            rc = CSAssemblyPartFiltering_Case390_R70357(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc
    End Function

End Class
