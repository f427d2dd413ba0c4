Option Strict Off

Imports ArrayList = System.Collections.ArrayList

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Filtering Logic"

#Region "WindowInfo Classes"


#End Region

#Region "BOM Exclusion Filtering"

    'HP I6
	Private Function CSAssemblyFiltering_Case32(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        
        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True
        ' Every rule below runs even after an earlier one has excluded the part, so one call can
        ' write several history entries. PartIncluded is only ever set to False, and nothing sets
        ' it back to True.
        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow

        '(Group=DB, ReferenceList=WNAE32)(Remove) Unit Type is Complete Unit, Slab Only, Sweep, Glass Only or Glass Moulding Only


        With New WindowInfo_WNAE32(l_SourceWindow)
			' The part is removed unless the unit type is one of the five listed answers. An empty
			' or Nothing answer matches none of them, so it also removes the part.
			If (.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV2_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV2_UnitType_UnitTypeAnswer <> "Sweep" AndAlso .QV2_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso .QV2_UnitType_UnitTypeAnswer <> "Glass Moulding Only") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(54403, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
            ' Only an answer outside "None" and Panels 1 to 3 keeps the part.
            If (.QV4_DoorPanel_PanelNeededAnswer = "None" OrElse .QV4_DoorPanel_PanelNeededAnswer = "Panel 1" OrElse .QV4_DoorPanel_PanelNeededAnswer = "Panel 2" OrElse .QV4_DoorPanel_PanelNeededAnswer = "Panel 3") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(54215, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        End With

        ' True only when no rule above fired.
        Return PartIncluded
    End Function

    'Slider I6
    Private Function CSAssemblyFiltering_Case36(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True
        ' The two rules are checked independently. For example, "No Glass" together with unit type
        ' "Sweep" fires both, logs 7785 and then 54370, and returns False.
        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow

        '(Group=CB, ReferenceList=WNAE36)(Remove) Glass Family Question is No Glass, Bore No Glass, Cut Out - No Glass, With Glass Moulding or Unanswered () AND Unit Type is Complete Unit, Slab Only or Glass Only ()


        With New WindowInfo_WNAE36(l_SourceWindow)
			' "Unanswered" is compared as literal answer text. An empty answer is not treated as
			' "Unanswered" here.
			If ((.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(7785, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
            ' Unlike the glass test, this is a whitelist. Any unit type other than the three
            ' listed, including an empty one, removes the part.
            If ((.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Glass Only")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(54370, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        End With

        Return PartIncluded
    End Function

    'Slider Folding I6
    Private Function CSAssemblyFiltering_Case37(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True
        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow

        '(Group=CB, ReferenceList=WNAE37)(Remove) Glass Family Question is No Glass, Bore No Glass, Cut Out - No Glass, With Glass Moulding or Unanswered () AND Unit Type is Complete Unit, Slab Only or Glass Only ()


        With New WindowInfo_WNAE37(l_SourceWindow)
			' The same glass-family test as Case36, but with its own rule number, 7787.
			If ((.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(7787, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
            ' A whitelist of three unit types. Anything else, including an empty answer, removes
            ' the part.
            If ((.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Glass Only")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(54373, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        End With

        Return PartIncluded
    End Function

    'Sliding Door
    Private Function CSAssemblyFiltering_Case18(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True
        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow

        '(Group=DB, ReferenceList=WNAE18)(Remove) Glass Family Question is Bore No Glass, Cut Out - No Glass, With Glass Moulding, No Glass or Unanswered AND Unit Type is Complete Unit, Slab Only or Glass Only


        With New WindowInfo_WNAE18(l_SourceWindow)
			' The same four glass-family answers as Case36 and Case37, listed in a different
			' order, so the result is the same.
			If ((.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(469, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
            ' A whitelist of unit types. Every other answer excludes the part and logs 54367.
            If ((.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Glass Only")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(54367, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        End With

        Return PartIncluded
    End Function

    ' i_6 Aluminum Mullion for Sale
    Private Function CSAssemblyFiltering_Case19(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


        '(Group=GA, ReferenceList=WNAE19)  # Grille Style is  Straight Grille (without glazing bar), Straight Grille (with glazing bar)

        '(Group=ST, ReferenceList=WNAE19) # Product Type is ST


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure

		Dim PartIncluded As Boolean = True

        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow
        Dim l_Grillleapp As WeltaRia.AGrilleApp = Nothing
        ' The grille application is read from the window once and shared by the grille rules
        ' below.
        l_Grillleapp = l_SourceWindow.Grilleapp

        Dim l_GrilleAppInfo As New GrilleAppInfo_WNAE19(l_Grillleapp)
        With New WindowInfo_WNAE19(l_SourceWindow)
            ' A grille application index of 0 or 10 removes the part regardless of the custom
            ' condition.
            If (l_GrilleAppInfo.iGAI = 0 OrElse l_GrilleAppInfo.iGAI = 10) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(474, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If


            ' The custom condition is consulted only when the index is neither 6 nor 7. For those
            ' two values it is never evaluated.
            If (l_GrilleAppInfo.iGAI <> 6 AndAlso l_GrilleAppInfo.iGAI <> 7) Then
                ' The CFNotSet flag makes CustomCondition run at most once per WindowInfo. The
                ' result is cached in CF_A18I873Cpto before it is tested.
                If .CFNotSet_A18I873Cpto Then
                    .CF_A18I873Cpto = CustomCondition("A18I873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A18I873Cpto = False
                End If
                If .CF_A18I873Cpto Then

                    PartIncluded = False
                    AddHistoryLogEntryFilterRule(70590, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
                End If
            End If


        End With

        Return PartIncluded
    End Function

    ' Custom Commercial Sash
    Private Function CSAssemblyFiltering_Case20(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


        '(Group=GA, ReferenceList=WNAE20)  # Grille Style is  Straight Grille with Straitile, Straight Grille with Wood Muntin

        '(Group=ST, ReferenceList=WNAE20) # Product Type is ST

		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True

        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow
        Dim l_Grillleapp As WeltaRia.AGrilleApp = Nothing
        l_Grillleapp = l_SourceWindow.Grilleapp


        Dim l_GrilleAppInfo As New GrilleAppInfo_WNAE20(l_Grillleapp)
        With New WindowInfo_WNAE20(l_SourceWindow)
            ' The "No Glass"/"Unanswered" case and the "Bore No Glass" case log different rule
            ' numbers, 6717 and 7613, so they stay as separate checks.
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(6717, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(7613, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

            ' Each prefix test is guarded by IsNullOrEmpty so that a missing glass name never
            ' reaches StartsWith. The match ignores case, so "q470…" counts as "Q470". Door-panel
            ' and sidelite glass names are checked with the same prefixes.
            If (.QV3_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" OrElse _
                .QV3_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" OrElse _
                (Not String.IsNullOrEmpty(.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso .QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso .QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso .QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV5_DoorPanel_SpecialtyGlassNameAnswer) AndAlso .QV5_DoorPanel_SpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso .QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso .QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso .QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                (Not String.IsNullOrEmpty(.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso .QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase))) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(14495, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If


            ' This reduces to: the product is not AssuredBC and the moulding is "No Glass
            ' Moulding" or "Unanswered". AssuredBC units keep the part whatever the moulding is.
            If ((.iPType <> ProductTypes.AssuredBC) AndAlso _
                (.QV9_DoorPanel_GlassMouldingAnswer = "No Glass Moulding")) OrElse _
                ((.iPType <> ProductTypes.AssuredBC) AndAlso _
                (.QV9_DoorPanel_GlassMouldingAnswer = "Unanswered")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(54352, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

            ' The doubled quote in the literal is one quote character, so the stored answer must
            ' read exactly: Craftsman Flushmount (for 3/4" Glass).
            If (.iPType <> ProductTypes.AssuredBC) AndAlso _
                (.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") AndAlso _
                (.QV9_DoorPanel_GlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(68915, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

            ' All nine conditions must hold together. The grille index comes from the grille
            ' application info, while iGPI comes from the window info.
            If (.QV10_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso _
               (.QV12_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso _
               (.QV3_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso _
               (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso _
               (.QV13_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso _
               (.QV14_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso _
               (l_GrilleAppInfo.iGAI = 2) AndAlso _
               (.iGPI = 10) AndAlso _
               (l_GrilleAppInfo.QV15_ga_GrilleColorAnswer = "White") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(61430, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        
            ' "Panel 1" is not in this list, so Panel 1, and any answer other than the four
            ' listed, keeps the part.
            If (.QV16_DoorPanel_PanelNeededAnswer = "None" OrElse .QV16_DoorPanel_PanelNeededAnswer = "Panel 2" OrElse .QV16_DoorPanel_PanelNeededAnswer = "Panel 3" OrElse .QV16_DoorPanel_PanelNeededAnswer = "Panel 4") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(74055, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

            ' Five unit types keep the part here, one more than Case32 allows ("Panel Only").
            If (.QV17_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV17_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV17_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso .QV17_UnitType_UnitTypeAnswer <> "Glass Moulding Only" AndAlso .QV17_UnitType_UnitTypeAnswer <> "Panel Only") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(74194, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

        End With

        Return PartIncluded

    End Function

    ' Sliding Patio Frame
    Private Function CSAssemblyFiltering_Case21(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure

		Dim PartIncluded As Boolean = True

        '(Group=Fr, ReferenceList=WNAE21) Brickmould or Frame is Unanswered (), None () AND Unit Type is Complete Unit (), Brickmould (), Frame Only ()

        With New WindowInfo_WNAE21(SourceWindow)
			' "None" and "Unanswered" both mean no brickmould or nail fin, and both remove the
			' frame part.
			If (.QV2_Frame_BrickmouldorNailFinAnswer = "None" OrElse .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(7591, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
            ' A whitelist. Unit types other than Complete Unit, Brickmould or Frame Only remove
            ' the part.
            If (.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Brickmould" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Frame Only") Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(53995, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If

            ' Any shape other than rectangular removes the part, independent of the answers above.
            If .iShape <> WindowTypes.Rectangle Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(55431, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        End With


        Return PartIncluded
    End Function

    'Sliding Door French
    Private Function CSAssemblyFiltering_Case22(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean



        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True

        '(Group=GD, ReferenceList=WNAE22)(Remove) 12.1.1.15. DOORS/Sliding Door French ASCOM (72 x 80) No Grid and Sliding Door French ASCOM (96 x 80) No Grid


        Dim blnResult As Boolean = True


        ' blnResult is never changed after it is set to True. This set therefore excludes the
        ' assembly and logs rule 487 on every call, whatever the window.
        If blnResult Then
            PartIncluded = False
            AddHistoryLogEntryFilterRule(487, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
        End If

        Return PartIncluded
    End Function

    'Sliding Door French NG
    Private Function CSAssemblyFiltering_Case24(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Parameter string containing CustomConditionParameters defined for this conditionset#


		'Must be a CSConditionSet node!


		'boolean to determine if Source part(s) is filtered/removed; true means item(s) included in structure; false means item(s) excluded from structure
		Dim PartIncluded As Boolean = True
        ' The two rules are independent. A screen answer of "None" and an excluded product type
        ' together log both 436 and 60345.
        Dim l_SourceWindow As WeltaRia.AWindow = SourceWindow

        '(Group=SC, ReferenceList=WNAE24)(Remove) Screen Option is No Screen, None or Unanswered AND Unit Type is Screen Only, Complete Unit ()
        '(Remove) Product Type is Sliding Door French, Currency Assured, Patio, Sliding Door French FWD ASCOM or Sliding Door French Halton


        With New WindowInfo_WNAE24(l_SourceWindow)
			' "No Screen", "None" and "Unanswered" are treated alike.
			If ((.QV2_Screen_ScreenOptionAnswer = "No Screen" OrElse .QV2_Screen_ScreenOptionAnswer = "None" OrElse .QV2_Screen_ScreenOptionAnswer = "Unanswered")) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(436, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
            ' OrElse stops at the first true test, so a unit type outside Screen Only and Complete
            ' Unit removes the part without the product type being checked.
            If ((.QV4_UnitType_UnitTypeAnswer <> "Screen Only" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Complete Unit") OrElse
                .iPType = ProductTypes.AssuredBC OrElse
                .iPType = ProductTypes.Patio OrElse
                .iPType = ProductTypes.SlidingDoorFrenchFutureWindowDesign OrElse
                .iPType = ProductTypes.SlidingDoorFrenchHalton OrElse
                CInt(.iPType) = 128) Then
                PartIncluded = False
                AddHistoryLogEntryFilterRule(60345, PartIncluded, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludedFromAutoAdd, BomHistoryTargets.BomWindow)
            End If
        End With

        Return PartIncluded
    End Function

#End Region

#End Region

End Class
