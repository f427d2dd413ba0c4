' Each private function decides whether one part of an assembly goes into the bill of materials
' for a window, and returns True unless one of its rules excludes the part. Most of them wrap the
' source window in a case-specific WindowInfo object and test its series ID, its base product type
' and its question answers in a fixed order. A rule that fires reassigns Export rather than
' combining with it, so when rules disagree the last one to fire decides. Every rule that fires
' passes its rule number, the new flag, the assembly ID and the part ID to
' AddHistoryLogEntryFilterRule. Custom conditions are computed on first use and stored on the
' window-info object, and Case296 hands one series-specific rule to a helper that takes the
' running result and hands it back.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Order matters here. For series 18 with vintage "Unanswered", the first rule sets False
    ''' because 18 is neither 19 nor 24. The second rule then sets True, and the result stays True
    ''' unless the base type is Mass_Units. For series 19 with AssemblyID 126, the first rule is
    ''' skipped and the fourth rule sets False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case353(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE353(SourceWindow)

            ' Only series 19 and 24 pass this check, and every other series starts out excluded.
            If .iSeriesID <> 19 AndAlso .iSeriesID <> 24 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60770, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' AndAlso binds tighter than OrElse, so this reads as series 18 with vintage
            ' "Unanswered" or "Insulbar Frame". It is the only rule in the file that sets Export
            ' back to True, and it re-admits series 18 parts that the first rule excluded.
            If .iSeriesID = 18 AndAlso .QV2_Frame_LumaFrameVintageAnswer = "Unanswered" OrElse
                     .iSeriesID = 18 AndAlso .QV2_Frame_LumaFrameVintageAnswer = "Insulbar Frame" Then
                Export = True
                Call AddHistoryLogEntryFilterRule(83544, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_True, BomHistoryTargets.Part)
            End If

            ' This rule runs after the re-admission, so a Mass_Units base type excludes the part
            ' even for a re-admitted series 18 window.
            If .iBasePType = ProductTypes.Mass_Units Then
                Export = False
                Call AddHistoryLogEntryFilterRule(72471, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' By precedence this means assembly 126 with series 19 or 24, which are the series the
            ' first rule let through, and it excludes them for that one assembly.
            If AssemblyID = 126 AndAlso .iSeriesID = 19 OrElse AssemblyID = 126 AndAlso .iSeriesID = 24 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(74189, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case358(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        ' Only series 18 keeps the part.
        With New WindowInfo_WNPE358(SourceWindow)

            If .iSeriesID <> 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60773, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case339(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE339(SourceWindow)

            ' The part is kept only when both hold: the interior material is "PVC Capped Inside"
            ' and the custom jamb extension width is positive. A width of 0 or below excludes the
            ' part even with PVC.
            If .QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside" OrElse
                     .QV3_Frame_CustomInteriorJambExtensionWidthFloatValue <= 0 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(59010, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case341(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE341(SourceWindow)

            If .QV2_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(65546, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' This condition can only hold when the previous rule's condition holds, so Export is
            ' already False by then. The only effect is a second history entry under rule 65547
            ' when ShortDescriptionIDList contains 21.
            If ShortDescriptionIDList.Contains(21) AndAlso .QV2_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(65547, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' Only "Complete Unit" and "Slab Only" keep the part.
            If .QV3_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso
                    .QV3_UnitType_UnitTypeAnswer <> "Slab Only" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(65548, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' A Steel slab excludes the part whatever the earlier rules decided.
            If .QV4_UnitType_SlabMaterialAnswer = "Steel" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60492, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case342(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE342(SourceWindow)

            ' The custom condition ICAP579 is evaluated on first use with a parameter built from
            ' the source window. Clearing the NotSet flag after storing the result lets later
            ' reads on this same object reuse the stored value instead of evaluating again.
            If .CFNotSet_ICAP579 Then
                .CF_ICAP579 = CustomCondition("ICAP579", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP579 = False
            End If

            ' The part is excluded when the custom condition comes out False.
            If .CF_ICAP579 = False Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60530, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' An Accessory base type excludes the part even when the custom condition passed.
            If .iBasePType = ProductTypes.Accessory Then
                Export = False
                Call AddHistoryLogEntryFilterRule(74351, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case343(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE343(SourceWindow)

            ' By precedence this reads as Steel, or Fiberglass without "Staining Kit". Fiberglass
            ' with a staining kit keeps the part, and so does any other slab material.
            If .QV2_UnitType_SlabMaterialAnswer = "Steel" OrElse
                    .QV2_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso .QV4_ColorFinish_StainingmodeAnswer <> "Staining Kit" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60631, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case280(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE280(SourceWindow)

            ' Only "Complete Unit", "Frame Only" and "Frame Extensions" keep the part, and any
            ' other answer excludes it.
            If .QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso
                 .QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso
                   .QV2_UnitType_UnitTypeAnswer <> "Frame Extensions" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(73484, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    ''' <summary>
    ''' No window-info object is built here, and SourceWindow is never read. The result rests only
    ''' on the inherited ShortDescriptionIDList.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case51(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        ' Any one of the IDs 18, 28 or 42 in the list excludes the part.
        If ShortDescriptionIDList.Contains(18) OrElse
            ShortDescriptionIDList.Contains(28) OrElse
            ShortDescriptionIDList.Contains(42) Then
            Export = False
            Call AddHistoryLogEntryFilterRule(66866, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
        End If

        Return Export

    End Function

    Private Function CSAssemblyPartFiltering_Case19(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE19(SourceWindow)

            ' The "Mastergrain Frame" answer excludes the part, and every other answer keeps it.
            If .QV2_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(76892, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case337(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE337(SourceWindow)

            ' The part is kept only when one of the three decorative shelf answers was chosen.
            If .QV2_DoorPanel_DecorativeShelfAnswer <> "Exterior Decorative Shelf" AndAlso
                   .QV2_DoorPanel_DecorativeShelfAnswer <> "Exterior And Interior Decorative Shelves" AndAlso
                    .QV2_DoorPanel_DecorativeShelfAnswer <> "Interior Decorative Shelf" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(57664, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case338(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE338(SourceWindow)

            ' "Wood Inside" and "Unanswered" exclude the part, and any other interior material
            ' keeps it.
            If .QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside" OrElse
                   .QV2_Frame_InteriorFrameMaterialAnswer = "Unanswered" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(58486, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case290(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE290(SourceWindow)

            ' Series 18 and series 1 exclude the part.
            If .iSeriesID = 18 OrElse .iSeriesID = 1 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60825, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case282(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE282(SourceWindow)

            ' Series 18 excludes the part, and the rule is logged under its own number.
            If .iSeriesID = 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60873, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case283(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE283(SourceWindow)

            ' This is the same series 18 test as Case282, logged under a different rule number.
            If .iSeriesID = 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(68275, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case279(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE279(SourceWindow)

            ' These are the same three keeping answers as Case280, logged under a different rule
            ' number.
            If .QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso
                 .QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso
                  .QV2_UnitType_UnitTypeAnswer <> "Frame Extensions" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(73483, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case292(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE292(SourceWindow)

            ' Series 18 excludes the part.
            If .iSeriesID = 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(68282, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case317(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE317(SourceWindow)

            ' Series 1 and series 18 exclude the part.
            If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(70240, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case298(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE298(SourceWindow)

            ' Series 4, 5, 21 and 22 exclude the part.
            If .iSeriesID = 5 OrElse .iSeriesID = 4 OrElse .iSeriesID = 21 OrElse .iSeriesID = 22 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(67155, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If
            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case295(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE295(SourceWindow)

            ' This rule and the next are independent. A non-PVC series 18 window fires both and
            ' logs 60758 and then 68281, while a PVC series 18 window is still excluded by the
            ' second rule.
            If .QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(60758, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            If .iSeriesID = 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(68281, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

    Private Function CSAssemblyPartFiltering_Case296(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        ' The window-info object is held in a variable so the same instance, along with any custom
        ' condition stored on it, can be passed to the helper.
        Dim winProps As New WindowInfo_WNPE296(SourceWindow)

        With winProps

            If .iSeriesID = 1 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(67799, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' The parenthesised clause excludes assembly 217 in series 18 with Aluminum extension
            ' material, even when the jamb width is "Other (Jamb Extension Included)".
            If .QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" OrElse
                 (AssemblyID = 217 AndAlso .iSeriesID = 18 AndAlso .QV3_Frame_LumaExtensionMaterialAnswer = "Aluminum") Then
                Export = False
                Call AddHistoryLogEntryFilterRule(67982, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' Only "Applied 4 Sides" and "Loose 4 Sides" keep the part.
            If .QV4_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Applied 4 Sides" AndAlso
              .QV4_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Loose 4 Sides" Then
                Export = False
                Call AddHistoryLogEntryFilterRule(70801, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' The condition named "IsInstValue843>0" is computed on first use and stored on
            ' winProps, the same way as ICAP579 in Case342.
            If .CFNotSet_IsInstValue8430 Then
                .CF_IsInstValue8430 = CustomCondition("IsInstValue843>0", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsInstValue8430 = False
            End If

            If .CF_IsInstValue8430 = False Then
                Export = False
                Call AddHistoryLogEntryFilterRule(70799, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            ' For series 21 through 24, the helper receives the running Export value. It can only
            ' keep that value or clear it, so a part already excluded above stays excluded.
            If .iSeriesID = 21 OrElse .iSeriesID = 22 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24 Then
                Export = CSAssemblyPartFiltering_Case296_R89444(SourceWindow, AssemblyID, PartID, Export, winProps)
            End If

            Return Export

        End With

    End Function

    ''' <summary>
    ''' rc carries the caller's current result. Because it is passed ByVal, the caller only sees a
    ''' change through the return value, which it assigns back to Export. For example, with "Other
    ''' (Jamb Extension Included)", "Custom" and an overall width of 10.0, rc becomes False. A width
    ''' of exactly 9.75 keeps rc unchanged, because the test is strictly greater than.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case296_R89444(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE296) As Boolean

        If winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso
                winProps.QV5_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso
                winProps.QV6_Frame_CustomJambOverallWidthFloatValue > 9.75F Then
            rc = False
            ' The history entry records rule 89443 with the already-cleared rc, which matches how
            ' the other rules log their new value.
            Call AddHistoryLogEntryFilterRule(89443, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
        End If

        Return rc

    End Function

    Private Function CSAssemblyPartFiltering_Case299(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim Export As Boolean = True

        With New WindowInfo_WNPE299(SourceWindow)

            ' Series 1 and series 18 exclude the part.
            If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                Export = False
                Call AddHistoryLogEntryFilterRule(69267, Export, AssemblyID, -1, PartID, -1, BomHistoryActions.Property_False, BomHistoryTargets.Part)
            End If

            Return Export

        End With

    End Function

End Class
