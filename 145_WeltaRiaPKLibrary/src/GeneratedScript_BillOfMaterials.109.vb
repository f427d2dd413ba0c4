' Decides, for each assembly and part, whether a part stays in a window's bill of materials. Each
' CSAssemblyPartFiltering_Case method starts from include (True), or from the caller's value in
' Case214, and runs a fixed list of rules against a WindowInfo_WNPE object built from
' SourceWindow. A rule combines questionnaire answers, type and series numbers, AssemblyID and
' named CustomCondition results. When a rule matches, it overwrites rc and passes its rule number,
' the new rc, AssemblyID, PartID and an Exclude or Include action to AddHistoryLogEntryFilterRule.
' Because every match overwrites rc, the last matching rule decides the result, so the order of
' rules matters. CustomCondition results are cached on winProps behind CFNotSet_ flags, so each
' named condition is evaluated at most once per winProps object.
Imports ZALDETIA.BasicDataClasses
Imports ZALDETIA.ConnectorInterface
Imports ZALDETIA.DataFunctionsLib
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Language
Imports WeltaRia
Imports ZALDETIA.ReportingLayer
Imports ZALDETIA.UI

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM ASSEMBLY, PART FILTERING"
    ''' <summary>
    ''' Unlike the other cases, this one receives rc and winProps from its caller instead of
    ''' starting from True with a fresh WindowInfo. Its rules therefore refine a result already
    ''' computed elsewhere, and any CustomCondition values the caller already cached on winProps are
    ''' reused instead of evaluated again.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case214_R70415(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE214) As Boolean
        ' Lazy evaluation: CustomCondition runs only while its not-set flag is still raised.
        ' Lowering the flag afterwards makes every later check of the same name on this winProps
        ' read the stored CF_ value.
        If winProps.CFNotSet_AcI873Cpto Then
            winProps.CF_AcI873Cpto = CustomCondition("AcI873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873Cpto = False
        End If

        Dim boolCondition_CustomWindowBOMExclusionConditionNPE214Set06 As Boolean
        boolCondition_CustomWindowBOMExclusionConditionNPE214Set06 = winProps.CF_AcI873Cpto

        ' Logical OR of the two custom conditions, written as a chain: the second condition is
        ' evaluated only when the first is False, so AcI873CMTO is never computed when AcI873Cpto
        ' already holds.
        If boolCondition_CustomWindowBOMExclusionConditionNPE214Set06 = False Then
            If winProps.CFNotSet_AcI873CMTO Then
                winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI873CMTO = False
            End If

            boolCondition_CustomWindowBOMExclusionConditionNPE214Set06 = winProps.CF_AcI873CMTO
        End If
        If boolCondition_CustomWindowBOMExclusionConditionNPE214Set06 Then
            rc = False
            AddHistoryLogEntryFilterRule(70416, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_QV2_DoorPanel_DoorGlassStyle_Q06 As Boolean
        ' Door glass family is tested only when iPType is not 39; otherwise the sidelite family is
        ' tested on the next branch. For example, iPType 5 with door family "Custom" excludes the
        ' part under rule 47917. iPType 39 with sidelite family "Standard Quick Ship" fails both
        ' branches and leaves rc unchanged.
        boolCondition_QV2_DoorPanel_DoorGlassStyle_Q06 = (winProps.iPType <> 39) AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship") AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line")

        If boolCondition_QV2_DoorPanel_DoorGlassStyle_Q06 = False Then
            Dim boolCondition_QV4_SidelitePanel_SideliteGlassStyle_Q06 As Boolean
            boolCondition_QV4_SidelitePanel_SideliteGlassStyle_Q06 = (winProps.iPType = 39) AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line") AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship")

            boolCondition_QV2_DoorPanel_DoorGlassStyle_Q06 = boolCondition_QV4_SidelitePanel_SideliteGlassStyle_Q06
        End If
        ' This runs after the custom-condition rule and can only set rc to False, so either rule
        ' alone is enough to exclude the part.
        If boolCondition_QV2_DoorPanel_DoorGlassStyle_Q06 Then
            rc = False
            AddHistoryLogEntryFilterRule(47917, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts from include and applies four independent exclusion rules in turn. No rule here sets
    ''' rc back to True, so any single match excludes the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case215(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE215(SourceWindow)

        ' Same glass-family test as in Case214: the door family is checked when iPType is not 39,
        ' and the sidelite family when it is 39. Neither family may be one of the two standard
        ' lines.
        Dim boolCondition_QV2_DoorPanel_DoorGlassStyle_Q11 As Boolean
        boolCondition_QV2_DoorPanel_DoorGlassStyle_Q11 = (winProps.iPType <> 39) AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship") AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line")

        If boolCondition_QV2_DoorPanel_DoorGlassStyle_Q11 = False Then
            Dim boolCondition_QV4_SidelitePanel_SideliteGlassStyle_Q11 As Boolean
            boolCondition_QV4_SidelitePanel_SideliteGlassStyle_Q11 = (winProps.iPType = 39) AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line") AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship")

            boolCondition_QV2_DoorPanel_DoorGlassStyle_Q11 = boolCondition_QV4_SidelitePanel_SideliteGlassStyle_Q11
        End If
        If boolCondition_QV2_DoorPanel_DoorGlassStyle_Q11 Then
            rc = False
            AddHistoryLogEntryFilterRule(48249, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        ' Logical AND: the part is excluded when P214IAc holds and the part is not a hinge door.
        ' IsThisAHingeDoor is evaluated only when P214IAc is True.
        Dim boolCondition_CustomWindowBOMExclusionConditionNPE215Set06 As Boolean
        If winProps.CFNotSet_P214IAc Then
            winProps.CF_P214IAc = CustomCondition("P214IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_P214IAc = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE215Set06 = winProps.CF_P214IAc
        If boolCondition_CustomWindowBOMExclusionConditionNPE215Set06 Then
            If winProps.CFNotSet_IsThisAHingeDoor Then
                winProps.CF_IsThisAHingeDoor = CustomCondition("IsThisAHingeDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsThisAHingeDoor = False
            End If

            boolCondition_CustomWindowBOMExclusionConditionNPE215Set06 = Not winProps.CF_IsThisAHingeDoor
        End If
        If boolCondition_CustomWindowBOMExclusionConditionNPE215Set06 Then
            rc = False
            AddHistoryLogEntryFilterRule(48245, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        ' Logical OR of AcI873Cpts and AcI873Cmts. The second is looked up only when the first is
        ' False.
        Dim boolCondition_CustomWindowBOMExclusionConditionNPE215Set16 As Boolean
        If winProps.CFNotSet_AcI873Cpts Then
            winProps.CF_AcI873Cpts = CustomCondition("AcI873Cpts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873Cpts = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE215Set16 = winProps.CF_AcI873Cpts

        If boolCondition_CustomWindowBOMExclusionConditionNPE215Set16 = False Then
            If winProps.CFNotSet_AcI873Cmts Then
                winProps.CF_AcI873Cmts = CustomCondition("AcI873Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI873Cmts = False
            End If

            boolCondition_CustomWindowBOMExclusionConditionNPE215Set16 = winProps.CF_AcI873Cmts
        End If
        If boolCondition_CustomWindowBOMExclusionConditionNPE215Set16 Then
            rc = False
            AddHistoryLogEntryFilterRule(70363, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        ' Net effect is AcI873CMTO AND ((iPType 110 with series 20) OR sBasePType not containing
        ' "SLIDING"). For example, iPType 110, series 20 and CMTO False fails the first branch,
        ' then falls into the second branch. That branch reads the cached False again, so the
        ' result stays False.
        Dim boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 As Boolean
        Dim boolCondition_WindowBasePTypeEqualsSeriesIDPT_Q82 As Boolean
        boolCondition_WindowBasePTypeEqualsSeriesIDPT_Q82 = (winProps.iPType = 110) AndAlso (winProps.iSeriesID = 20)

        boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 = boolCondition_WindowBasePTypeEqualsSeriesIDPT_Q82
        If boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 Then
            ' The first read of AcI873CMTO in this method may evaluate it; the repeat read further
            ' down then hits the cache.
            If winProps.CFNotSet_AcI873CMTO Then
                winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI873CMTO = False
            End If

            boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 = winProps.CF_AcI873CMTO
        End If
        If (boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 = False) Then
            Dim boolCondition_WindowBasePTypeContainsGL4_Q5 As Boolean
            ' The match ignores letter case, so "Sliding" or "sliding" also counts. A null or
            ' empty sBasePType is treated as not containing the word, which makes the negated test
            ' True.
            boolCondition_WindowBasePTypeContainsGL4_Q5 = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("SLIDING", StringComparison.InvariantCultureIgnoreCase) >= 0

            boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 = Not boolCondition_WindowBasePTypeContainsGL4_Q5
            If boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 Then
                If winProps.CFNotSet_AcI873CMTO Then
                    winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI873CMTO = False
                End If

                boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 = winProps.CF_AcI873CMTO
            End If
        End If
        ' Set26 is the last rule, so when it matches, the part is excluded whatever the earlier
        ' rules decided.
        If boolCondition_CustomWindowBOMExclusionConditionNPE215Set26 Then
            rc = False
            AddHistoryLogEntryFilterRule(86209, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Every call first excludes the part, then lets later include rules bring it back. The final
    ''' rc depends on the last of rules 9505, 49223, 76681 and 81261 that matched.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case216(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE216(SourceWindow)

        ' This block runs on every call, so rc is False unless a later include rule matches.
        If True Then
            rc = False
            AddHistoryLogEntryFilterRule(9505, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 As Boolean
        ' Start of a seven-way OR across door and sidelite moulding answers and one custom
        ' condition. Each later test runs only while every earlier one was False, and the first
        ' True stops the chain.
        boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = (winProps.QV2_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext")

        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QV4_SidelitePanel_SideliteGlassMouldingType_Q19 As Boolean
            boolCondition_QV4_SidelitePanel_SideliteGlassMouldingType_Q19 = (winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext")

            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QV4_SidelitePanel_SideliteGlassMouldingType_Q19
        End If
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19 As Boolean
            boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19 = (winProps.QV2_DoorPanel_GlassMouldingAnswer = "Craftsman Flat")

            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19
        End If
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19 As Boolean
            ' The doubled quote inside the literal is Visual Basic's escape for one quote
            ' character, so the answer compared ends in a quote mark after 3/4.
            boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19 = (winProps.QV2_DoorPanel_GlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)")

            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19
        End If
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QV4_SidelitePanel_SideliteGlassMouldingStyle_Q19 As Boolean
            boolCondition_QV4_SidelitePanel_SideliteGlassMouldingStyle_Q19 = (winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)")

            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QV4_SidelitePanel_SideliteGlassMouldingStyle_Q19
        End If
        ' IsGlassMouldingShaped is evaluated only when none of the four answer tests before it
        ' matched, so with a door moulding of "Craftsman Flat" the custom condition is never
        ' computed.
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QualifyValue24 As Boolean
            If winProps.CFNotSet_IsGlassMouldingShaped Then
                winProps.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsGlassMouldingShaped = False
            End If

            boolCondition_QualifyValue24 = winProps.CF_IsGlassMouldingShaped
            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QualifyValue24
        End If
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19 As Boolean
            boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19 = (winProps.QV2_DoorPanel_GlassMouldingAnswer = "Contemporary Aluminum Ext/PVC Int")

            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QV2_DoorPanel_GlassMouldingStyle_Q19
        End If
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = False Then
            Dim boolCondition_QV4_SidelitePanel_SideliteGlassMouldingStyle_Q19 As Boolean
            boolCondition_QV4_SidelitePanel_SideliteGlassMouldingStyle_Q19 = (winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer = "Contemporary Aluminum Ext/PVC Int")

            boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 = boolCondition_QV4_SidelitePanel_SideliteGlassMouldingStyle_Q19
        End If
        ' When any moulding test matched, this reverses the unconditional exclusion. For example,
        ' door moulding "PVC Interior / Aluminum Ext" with both later custom conditions False ends
        ' with rc True.
        If boolCondition_QV2_DoorPanel_GlassMouldingType_Q19 Then
            rc = True
            AddHistoryLogEntryFilterRule(49223, rc, AssemblyID, , PartID, , BomHistoryActions.Include, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_CustomWindowBOMExclusionConditionNPE216Set16 As Boolean
        If winProps.CFNotSet_AcI907Cincluded Then
            winProps.CF_AcI907Cincluded = CustomCondition("AcI907Cincluded", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI907Cincluded = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE216Set16 = winProps.CF_AcI907Cincluded
        ' This exclusion comes after the moulding include, so AcI907Cincluded excludes the part
        ' even when a moulding rule included it.
        If boolCondition_CustomWindowBOMExclusionConditionNPE216Set16 Then
            rc = False
            AddHistoryLogEntryFilterRule(76681, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_CustomWindowBOMExclusionConditionNPE216Set26 As Boolean
        If winProps.CFNotSet_AcI907Cpto Then
            winProps.CF_AcI907Cpto = CustomCondition("AcI907Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI907Cpto = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE216Set26 = winProps.CF_AcI907Cpto
        ' This is the last rule, so AcI907Cpto being True includes the part regardless of every
        ' earlier rule, including the AcI907Cincluded exclusion.
        If boolCondition_CustomWindowBOMExclusionConditionNPE216Set26 Then
            rc = True
            AddHistoryLogEntryFilterRule(81261, rc, AssemblyID, , PartID, , BomHistoryActions.Include, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Two independent exclusion rules, with no include rule, so either one alone excludes the part
    ''' and rc never returns to True once set False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case217(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE217(SourceWindow)

        Dim boolCondition_WindowMaterialEqualsWood_Q12 As Boolean
        ' Only the exact answer "Wood" matches. Any other transom material, including an
        ' unanswered one, leaves rc unchanged.
        boolCondition_WindowMaterialEqualsWood_Q12 = (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood")
        If boolCondition_WindowMaterialEqualsWood_Q12 Then
            rc = False
            AddHistoryLogEntryFilterRule(9509, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_QV4_UnitType_UnitType_Q41 As Boolean
        ' Excludes the part for any unit-type answer outside the three listed ones. For example,
        ' "Slab Only" excludes it, and "Frame Only" keeps it.
        boolCondition_QV4_UnitType_UnitType_Q41 = (winProps.QV4_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (winProps.QV4_UnitType_UnitTypeAnswer <> "Frame Only") AndAlso (winProps.QV4_UnitType_UnitTypeAnswer <> "Frame Extensions")
        If boolCondition_QV4_UnitType_UnitType_Q41 Then
            rc = False
            AddHistoryLogEntryFilterRule(73485, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Non-standard branding is first excluded and then possibly re-included by a paint rule. A
    ''' "Standard" branding answer fails every rule, so rc stays True and nothing is logged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case236(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE236(SourceWindow)

        Dim boolCondition_QV2_Product_Branding_Q8 As Boolean
        ' Any branding answer other than exactly "Standard" excludes the part here, before the
        ' paint checks below are considered.
        boolCondition_QV2_Product_Branding_Q8 = (winProps.QV2_UnitType_ProductBrandingAnswer <> "Standard")
        If boolCondition_QV2_Product_Branding_Q8 Then
            rc = False
            AddHistoryLogEntryFilterRule(50673, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_QV2_Product_Branding_Q18 As Boolean
        ' Start of a four-way OR; every branch also requires non-standard branding, so this
        ' include can only undo the exclusion just above. The branches cover exterior or interior
        ' paint, each in the same-color or different-colors form.
        boolCondition_QV2_Product_Branding_Q18 = (winProps.QV2_UnitType_ProductBrandingAnswer <> "Standard") AndAlso (winProps.QV4_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")

        If boolCondition_QV2_Product_Branding_Q18 = False Then
            Dim boolCondition_QV4_ColorFinish_Exteriorpainted_Q18 As Boolean
            ' In the different-colors case, the exterior slab color must be a real choice: not
            ' "Unanswered", "Primed" or "White #141". For example, "Exterior painted different
            ' colors" with slab color "Primed" fails this branch and moves on to the interior
            ' checks.
            boolCondition_QV4_ColorFinish_Exteriorpainted_Q18 = (winProps.QV2_UnitType_ProductBrandingAnswer <> "Standard") AndAlso (winProps.QV4_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (Not (winProps.QV5_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered")) AndAlso (Not (winProps.QV5_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed")) AndAlso (Not (winProps.QV5_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141"))
            boolCondition_QV2_Product_Branding_Q18 = boolCondition_QV4_ColorFinish_Exteriorpainted_Q18
        End If

        If boolCondition_QV2_Product_Branding_Q18 = False Then
            Dim boolCondition_QV2_Product_Branding_Q23 As Boolean
            boolCondition_QV2_Product_Branding_Q23 = (winProps.QV2_UnitType_ProductBrandingAnswer <> "Standard") AndAlso (winProps.QV6_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")

            boolCondition_QV2_Product_Branding_Q18 = boolCondition_QV2_Product_Branding_Q23
        End If
        If boolCondition_QV2_Product_Branding_Q18 = False Then
            Dim boolCondition_QV2_Product_Branding_Q29 As Boolean
            boolCondition_QV2_Product_Branding_Q29 = (winProps.QV2_UnitType_ProductBrandingAnswer <> "Standard") AndAlso (winProps.QV6_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (Not (winProps.QV7_ColorFinish_InteriorSlabColorAnswer = "Unanswered")) AndAlso (Not (winProps.QV7_ColorFinish_InteriorSlabColorAnswer = "Primed")) AndAlso (Not (winProps.QV7_ColorFinish_InteriorSlabColorAnswer = "White #141"))
            boolCondition_QV2_Product_Branding_Q18 = boolCondition_QV2_Product_Branding_Q29
        End If

        ' Example: branding "Premium" with "Interior painted all same color" gives exclusion 50673
        ' and then inclusion 50687, so the final rc is True.
        If boolCondition_QV2_Product_Branding_Q18 Then
            rc = True
            AddHistoryLogEntryFilterRule(50687, rc, AssemblyID, , PartID, , BomHistoryActions.Include, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Filters filler parts by AssemblyID, frame materials and the HasOutswingMainWindow custom
    ''' condition. One exclusion rule, made of five OR'ed branches, is followed by one include rule
    ''' that can reverse it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case198(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE198(SourceWindow)

        Dim boolCondition_FillerSizeInterior_Q2 As Boolean
        ' The first three branches exclude assemblies 79, 124 and 13 whenever the interior frame
        ' material is anything other than "PVC Capped Inside". Any other AssemblyID skips these
        ' branches.
        boolCondition_FillerSizeInterior_Q2 = (AssemblyID = 79) AndAlso (winProps.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside")

        If boolCondition_FillerSizeInterior_Q2 = False Then
            Dim boolCondition_FillerSizeInterior_Q3 As Boolean
            boolCondition_FillerSizeInterior_Q3 = (AssemblyID = 124) AndAlso (winProps.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside")

            boolCondition_FillerSizeInterior_Q2 = boolCondition_FillerSizeInterior_Q3
        End If
        If boolCondition_FillerSizeInterior_Q2 = False Then
            Dim boolCondition_FillerSizeInterior_Q5 As Boolean
            boolCondition_FillerSizeInterior_Q5 = (AssemblyID = 13) AndAlso (winProps.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside")

            boolCondition_FillerSizeInterior_Q2 = boolCondition_FillerSizeInterior_Q5
        End If
        If boolCondition_FillerSizeInterior_Q2 = False Then
            Dim boolCondition_FillerSizeInterior_Q2N2 As Boolean
            ' For assembly 124, iPType 1 with a non-PVC exterior frame, exclusion also requires
            ' HasOutswingMainWindow. If that condition is False, the chain continues to the
            ' assembly-79 branch, which then fails on AssemblyID.
            boolCondition_FillerSizeInterior_Q2N2 = (AssemblyID = 124) AndAlso (winProps.iPType = 1) AndAlso (winProps.QV3_Frame_ExteriorFrameMaterialAnswer <> "PVC")

            boolCondition_FillerSizeInterior_Q2 = boolCondition_FillerSizeInterior_Q2N2
            If boolCondition_FillerSizeInterior_Q2 Then
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If

                boolCondition_FillerSizeInterior_Q2 = winProps.CF_HasOutswingMainWindow
            End If
        End If
        If boolCondition_FillerSizeInterior_Q2 = False Then
            Dim boolCondition_FillerSizeInterior_Q2N4 As Boolean
            boolCondition_FillerSizeInterior_Q2N4 = (AssemblyID = 79) AndAlso (winProps.iPType = 1) AndAlso (winProps.QV3_Frame_ExteriorFrameMaterialAnswer <> "PVC")

            boolCondition_FillerSizeInterior_Q2 = boolCondition_FillerSizeInterior_Q2N4
            If boolCondition_FillerSizeInterior_Q2 Then
                ' The same cached HasOutswingMainWindow value serves this branch and the include
                ' rule below, so CustomCondition runs at most once for it per call.
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If

                boolCondition_FillerSizeInterior_Q2 = winProps.CF_HasOutswingMainWindow
            End If
        End If
        If boolCondition_FillerSizeInterior_Q2 Then
            rc = False
            AddHistoryLogEntryFilterRule(53859, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_HasOutswingMainWindow_Q2 As Boolean
        ' The include needs a PVC exterior frame while the outswing exclusion branches need a
        ' non-PVC one, so for iPType 1 the two outswing rules cannot both match. The include can
        ' still override an exclusion from the interior-material branches.
        boolCondition_HasOutswingMainWindow_Q2 = (winProps.iPType = 1) AndAlso (winProps.QV3_Frame_ExteriorFrameMaterialAnswer = "PVC")
        If boolCondition_HasOutswingMainWindow_Q2 Then
            If winProps.CFNotSet_HasOutswingMainWindow Then
                winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_HasOutswingMainWindow = False
            End If

            boolCondition_HasOutswingMainWindow_Q2 = winProps.CF_HasOutswingMainWindow
        End If
        ' Example: assembly 13, interior "Wood", iPType 1, exterior "PVC" and
        ' HasOutswingMainWindow True is first excluded by rule 53859. Rule 79835 then includes it
        ' again, so the final rc is True.
        If boolCondition_HasOutswingMainWindow_Q2 Then
            rc = True
            AddHistoryLogEntryFilterRule(79835, rc, AssemblyID, , PartID, , BomHistoryActions.Include, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Single rule: with iPType 1, any transom material other than exactly "Welded PVC" excludes
    ''' the part. Every other iPType keeps it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case203(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE203(SourceWindow)

        Dim boolCondition_TransomMemberSuppliedWood_Q46 As Boolean
        boolCondition_TransomMemberSuppliedWood_Q46 = (winProps.iPType = 1) AndAlso (winProps.QV2_Frame_TransomFrameMaterialAnswer <> "Welded PVC")
        If boolCondition_TransomMemberSuppliedWood_Q46 Then
            rc = False
            AddHistoryLogEntryFilterRule(12355, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' The transom rule from Case203 under a different rule number, followed by the unit-type rule
    ''' used in Case217. Both only exclude, so either match leaves rc False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case205(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE205(SourceWindow)

        Dim boolCondition_TransomMemberSuppliedWood_Q46 As Boolean
        boolCondition_TransomMemberSuppliedWood_Q46 = (winProps.iPType = 1) AndAlso (winProps.QV2_Frame_TransomFrameMaterialAnswer <> "Welded PVC")
        If boolCondition_TransomMemberSuppliedWood_Q46 Then
            rc = False
            AddHistoryLogEntryFilterRule(53014, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Dim boolCondition_UnitType_Q2 As Boolean
        boolCondition_UnitType_Q2 = (winProps.QV4_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (winProps.QV4_UnitType_UnitTypeAnswer <> "Frame Only") AndAlso (winProps.QV4_UnitType_UnitTypeAnswer <> "Frame Extensions")
        If boolCondition_UnitType_Q2 Then
            rc = False
            AddHistoryLogEntryFilterRule(73481, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Inverse sense to most rules: the part is kept only when AcI907Cmto is True, and excluded
    ''' under rule 71749 when it is False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case182(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE182(SourceWindow)

        Dim boolCondition_CustomWindowBOMExclusionConditionNPE182Set06 As Boolean
        If winProps.CFNotSet_AcI907Cmto Then
            winProps.CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI907Cmto = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE182Set06 = winProps.CF_AcI907Cmto
        If boolCondition_CustomWindowBOMExclusionConditionNPE182Set06 = False Then
            rc = False
            AddHistoryLogEntryFilterRule(71749, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Same test as Case182, logged under rule 71751: a False AcI907Cmto excludes the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case184(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE184(SourceWindow)

        Dim boolCondition_CustomWindowBOMExclusionConditionNPE184Set06 As Boolean
        If winProps.CFNotSet_AcI907Cmto Then
            winProps.CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI907Cmto = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE184Set06 = winProps.CF_AcI907Cmto
        If boolCondition_CustomWindowBOMExclusionConditionNPE184Set06 = False Then
            rc = False
            AddHistoryLogEntryFilterRule(71751, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Same test as Case182, logged under rule 71752: a False AcI907Cmto excludes the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case187(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNPE187(SourceWindow)

        Dim boolCondition_CustomWindowBOMExclusionConditionNPE187Set06 As Boolean
        If winProps.CFNotSet_AcI907Cmto Then
            winProps.CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI907Cmto = False
        End If

        boolCondition_CustomWindowBOMExclusionConditionNPE187Set06 = winProps.CF_AcI907Cmto
        If boolCondition_CustomWindowBOMExclusionConditionNPE187Set06 = False Then
            rc = False
            AddHistoryLogEntryFilterRule(71752, rc, AssemblyID, , PartID, , BomHistoryActions.Exclude, BomHistoryTargets.Adder)
        End If

        Return rc
    End Function

#End Region

End Class
