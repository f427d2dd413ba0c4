' Decides, for each numbered filtering case, whether a part stays in the bill of materials of an
' assembly for the given window. Each case function wraps the source window in its own WindowInfo
' object and evaluates its exclusion conditions in order. The conditions test questionnaire
' answers, series or base-type numbers, the assembly ID, or the cached result of a named
' CustomCondition. Every condition that holds clears the result and writes one filter-rule history
' entry through AddHistoryLogEntryFilterRule. Conditions are not short-circuited, so one call can
' log several entries, and True means no condition matched.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Applies four independent conditions. The first is a security-bar check that applies to any
    ''' assembly. The other three only bite for assemblies 127, 128, 130 and 131, so parts of other
    ''' assemblies are judged by the security-bar answer alone.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case544(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE544(SourceWindow)

        'BOMExclusionCondition 1 (Security Bar)
        bExclude = Not oInfo.QV2_Hardware_SecurityBarAnswer = "Security Bar" AndAlso Not oInfo.QV2_Hardware_SecurityBarAnswer = "Adjustable Security Bar White" AndAlso Not oInfo.QV2_Hardware_SecurityBarAnswer = "Adjustable Security Bar Black"
        ' The part survives only when the security-bar answer is exactly one of the three listed
        ' strings. An unanswered question (Nothing or empty) fails all three comparisons and
        ' excludes the part. For example, "Adjustable Security Bar Black" makes every Not-equal
        ' False, so it is kept.
        If bExclude Then
            bShouldContinue = False
            ' The result string passed here is always "False", because bShouldContinue was cleared
            ' just before. The rule ID (90623) is what tells the history entries apart. The -1
            ' arguments and the UpdateQuantity/Part pair are the same in every call in this class.
            AddHistoryLogEntryFilterRule(90623, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        ' For assembly 127, "Left & Right Operating Panels" and "Left Operating Panel (Exterior
        ' View)" exclude the part whatever the base type. With iBasePType 25, every answer except
        ' "Center Panel Operating Right" excludes it. For example, 127 with base type 25 and
        ' "Right Operating Panel (Exterior View)" is excluded, while base type 24 with the same
        ' answer is kept.
        bExclude = (AssemblyID = 127 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 127 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 127 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(71724, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        ' This mirrors the assembly-127 rule for assembly 128 with left and right swapped. With
        ' base type 25, only "Center Panel Operating Left" keeps the part, and "Right Operating
        ' Panel (Exterior View)" excludes it at any base type.
        bExclude = (AssemblyID = 128 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 128 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 128 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left")
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(71725, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        ' This only applies when iBasePType is 25. Assembly 130 then keeps the part only for the
        ' right 3LITE panel or "Left & Right Operating Panels", and assembly 131 only for the left
        ' 3LITE panel. At any other base type, neither assembly is affected by this condition.
        bExclude = (AssemblyID = 130 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 131 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)")
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(71726, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        ' This is True only if none of the four conditions above matched. Because all four are
        ' evaluated, a part can leave up to four history entries before this returns False.
        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This is the single custom-condition pattern repeated by most cases below. The named
    ''' condition is computed on demand, stored on the info object, and the part is dropped when it
    ''' evaluates False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case534(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE534(SourceWindow)

        'BOMExclusionCondition 1 (ICAP888)
        If oInfo.CFNotSet_ICAP888 Then
            ' CustomCondition receives the name and a fresh parameter object wrapping the same
            ' SourceWindow. Its Boolean result is stored so that later reads through this info
            ' object do not evaluate it again.
            oInfo.CF_ICAP888 = CustomCondition("ICAP888", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            ' The flag must be cleared after storing. Otherwise the check above would treat the
            ' stored value as missing and call CustomCondition again.
            oInfo.CFNotSet_ICAP888 = False
        End If
        ' The condition is inverted: a True custom result keeps the part, and a False one excludes
        ' it.
        bExclude = Not oInfo.CF_ICAP888
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70563, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This follows the same on-demand custom-condition pattern as Case534. Only the condition name
    ''' (ICAP883) and the logged rule ID (70559) differ.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case535(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE535(SourceWindow)

        'BOMExclusionCondition 1 (ICAP883)
        If oInfo.CFNotSet_ICAP883 Then
            oInfo.CF_ICAP883 = CustomCondition("ICAP883", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP883 = False
        End If
        bExclude = Not oInfo.CF_ICAP883
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70559, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This uses the same pattern with condition ICAP884. A False result excludes the part and logs
    ''' rule 70560.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case537(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE537(SourceWindow)

        'BOMExclusionCondition 1 (ICAP884)
        If oInfo.CFNotSet_ICAP884 Then
            oInfo.CF_ICAP884 = CustomCondition("ICAP884", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP884 = False
        End If
        bExclude = Not oInfo.CF_ICAP884
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70560, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This uses the same pattern with condition ICAP885. The rule IDs in these cases do not follow
    ''' the case numbers, so each one must be kept as written.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case536(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE536(SourceWindow)

        'BOMExclusionCondition 1 (ICAP885)
        If oInfo.CFNotSet_ICAP885 Then
            oInfo.CF_ICAP885 = CustomCondition("ICAP885", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP885 = False
        End If
        bExclude = Not oInfo.CF_ICAP885
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70558, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This uses the same pattern with condition ICAP892. A False result excludes the part and logs
    ''' rule 70463.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case539(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE539(SourceWindow)

        'BOMExclusionCondition 1 (ICAP892)
        If oInfo.CFNotSet_ICAP892 Then
            oInfo.CF_ICAP892 = CustomCondition("ICAP892", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP892 = False
        End If
        bExclude = Not oInfo.CF_ICAP892
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70463, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This uses the same pattern with condition ICAP893. A False result excludes the part and logs
    ''' rule 70464.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case540(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE540(SourceWindow)

        'BOMExclusionCondition 1 (ICAP893)
        If oInfo.CFNotSet_ICAP893 Then
            oInfo.CF_ICAP893 = CustomCondition("ICAP893", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP893 = False
        End If
        bExclude = Not oInfo.CF_ICAP893
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70464, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' The part is kept only when the footlock answer is exactly "Footlock" or "Footlock Black".
    ''' Any other answer, including an empty one, excludes it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case527(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE527(SourceWindow)

        'BOMExclusionCondition 1 (Footlock)
        bExclude = Not oInfo.QV2_Hardware_FootlockAnswer = "Footlock" AndAlso Not oInfo.QV2_Hardware_FootlockAnswer = "Footlock Black"
        ' For example, "Footlock White" fails both equality tests, so bExclude is True and rule
        ' 90632 is logged.
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(90632, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This is the same footlock test as Case527, but it logs rule 90630, so the two cases can be
    ''' told apart in the history.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case526(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE526(SourceWindow)

        'BOMExclusionCondition 1 (Footlock)
        bExclude = Not oInfo.QV2_Hardware_FootlockAnswer = "Footlock" AndAlso Not oInfo.QV2_Hardware_FootlockAnswer = "Footlock Black"
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(90630, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' Both conditions are evaluated even when the footlock test already excluded the part. A part
    ''' failing both tests therefore logs rule 90710 and rule 69929.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case528(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE528(SourceWindow)

        'BOMExclusionCondition 1 (Footlock)
        bExclude = Not oInfo.QV2_Hardware_FootlockAnswer = "Footlock" AndAlso Not oInfo.QV2_Hardware_FootlockAnswer = "Footlock Black"
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(90710, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        'BOMExclusionCondition 2 (AcI631Cmo)
        If oInfo.CFNotSet_AcI631Cmo Then
            ' This custom condition is evaluated regardless of the footlock outcome, so
            ' CustomCondition runs on every call while the flag is still set.
            oInfo.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_AcI631Cmo = False
        End If
        ' A False custom result excludes the part independently of the footlock answer. A part
        ' with "Footlock" can still be dropped here.
        bExclude = Not oInfo.CF_AcI631Cmo
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69929, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This case has no real condition. bExclude starts True, so every call returns False and logs
    ''' rule 83602, and the window is never read.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case529(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean = True

        'BOMExclusionCondition 1
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(83602, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' The part is excluded when the custom condition fails or when the call width is negative.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case532(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE532(SourceWindow)

        'BOMExclusionCondition 1 (ICAP889)
        If oInfo.CFNotSet_ICAP889 Then
            oInfo.CF_ICAP889 = CustomCondition("ICAP889", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP889 = False
        End If
        ' OrElse skips the width test once the custom result is False. With ICAP889 True and
        ' DV1_CallWidthValue at -1 the part is still excluded, while a width of 0 keeps it.
        bExclude = Not oInfo.CF_ICAP889 OrElse oInfo.DV1_CallWidthValue < 0
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70561, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This is the same two-part test as Case532, using custom condition ICAP890 and rule 70562.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case533(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE533(SourceWindow)

        'BOMExclusionCondition 1 (ICAP890)
        If oInfo.CFNotSet_ICAP890 Then
            oInfo.CF_ICAP890 = CustomCondition("ICAP890", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_ICAP890 = False
        End If
        bExclude = Not oInfo.CF_ICAP890 OrElse oInfo.DV1_CallWidthValue < 0
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(70562, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This has the same structure as Case544, with its own rule IDs, but the security-bar test is
    ''' stricter.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case521(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE521(SourceWindow)

        'BOMExclusionCondition 1 (Security Bar)
        bExclude = Not oInfo.QV2_Hardware_SecurityBarAnswer = "Security Bar"
        ' Only the exact answer "Security Bar" keeps the part here. The adjustable white and black
        ' variants that Case544 accepts are excluded by this case.
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69876, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        ' This is the assembly-127 panel rule, identical to Case544 but logged as 69882. For
        ' example, "Left Operating Panel (Exterior View)" excludes the part at any base type.
        bExclude = (AssemblyID = 127 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 127 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 127 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69882, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        bExclude = (AssemblyID = 128 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 128 AndAlso oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 128 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left")
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69883, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        ' This is the assembly-130/131 base-type-25 rule, identical to Case544 but logged as
        ' 69885. Assembly 130 at base type 12 is unaffected.
        bExclude = (AssemblyID = 130 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 131 AndAlso oInfo.iBasePType = 25 AndAlso Not oInfo.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)")
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69885, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This custom-condition case shares the name P521IAc with Case522. Each case has its own info
    ''' object, and a False result logs rule 69887 here.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case523(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE523(SourceWindow)

        'BOMExclusionCondition 1 (P521IAc)
        If oInfo.CFNotSet_P521IAc Then
            oInfo.CF_P521IAc = CustomCondition("P521IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_P521IAc = False
        End If
        bExclude = Not oInfo.CF_P521IAc
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69887, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This evaluates the same P521IAc condition as Case523 against its own info object. The only
    ''' difference is that it logs rule 69888.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case522(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE522(SourceWindow)

        'BOMExclusionCondition 1 (P521IAc)
        If oInfo.CFNotSet_P521IAc Then
            oInfo.CF_P521IAc = CustomCondition("P521IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_P521IAc = False
        End If
        bExclude = Not oInfo.CF_P521IAc
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69888, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This uses the custom-condition pattern with P66IAc. A False result excludes the part and
    ''' logs rule 69896.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case524(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE524(SourceWindow)

        'BOMExclusionCondition 1 (P66IAc)
        If oInfo.CFNotSet_P66IAc Then
            oInfo.CF_P66IAc = CustomCondition("P66IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_P66IAc = False
        End If
        bExclude = Not oInfo.CF_P66IAc
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69896, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' Only series 1 keeps the part here. For example, iSeriesID 18 makes the inequality True and
    ''' logs rule 84513.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case520(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE520(SourceWindow)

        'BOMExclusionCondition 1 (SeriesID_Not_1)
        bExclude = Not oInfo.iSeriesID = 1
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(84513, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This uses the custom-condition pattern with P396IAc. A False result excludes the part and
    ''' logs rule 69910.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case525(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE525(SourceWindow)

        'BOMExclusionCondition 1 (P396IAc)
        If oInfo.CFNotSet_P396IAc Then
            oInfo.CF_P396IAc = CustomCondition("P396IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            oInfo.CFNotSet_P396IAc = False
        End If
        bExclude = Not oInfo.CF_P396IAc
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69910, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This is the reverse of the Case520 series test: series 1 and 18 are excluded and every other
    ''' series is kept.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case469(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE469(SourceWindow)

        'BOMExclusionCondition 1
        bExclude = oInfo.iSeriesID = 1 OrElse oInfo.iSeriesID = 18
        ' For example, iSeriesID 2 makes both comparisons False, so the part stays and no history
        ' entry is written.
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69828, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

    ''' <summary>
    ''' This is the same series test as Case469 (1 or 18 excluded), differing only in the logged
    ''' rule ID.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case474(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bShouldContinue As Boolean = True
        Dim bExclude As Boolean
        Dim oInfo As New WindowInfo_WNPE474(SourceWindow)

        'BOMExclusionCondition 1
        bExclude = oInfo.iSeriesID = 1 OrElse oInfo.iSeriesID = 18
        ' The exclusion for series 1 or 18 is recorded as rule 69829, one higher than the matching
        ' rule in Case469.
        If bExclude Then
            bShouldContinue = False
            AddHistoryLogEntryFilterRule(69829, bShouldContinue.ToString(), AssemblyID, -1, PartID, -1, BomHistoryActions.UpdateQuantity, BomHistoryTargets.Part)
        End If

        Return bShouldContinue
    End Function

End Class
