' Builds price modifiers for one window unit from its answered, visible questions, writing named
' amounts into the unit's PriceModContainer. R62931 first picks a frame material branch: R63242
' for Wood and R63243 for Welded PVC. It then sets brickmould, nail fin and custom glass amounts
' from fixed numbers. R63242 fans out by glazing type, by glazing method plus energetic glass, and
' by toplite height range, then sets capping and frame extension amounts. Each setPriceModValue
' call is followed by an AddPricingHistory call with the same name and value, so the history
' mirrors the writes in call order.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generate Price Mods"

    ''' <summary>
    ''' Runs unconditionally because of If True. It writes 999998 and then a width-based lookup,
    ''' both under the name "Pinhead Glass", and logs each write.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63239(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'T.C. Case 64261
        If True Then
            ' The temp starts at 0 and is incremented, so the stored amount equals the added
            ' constant exactly. The history copy is taken before the write, so the logged figure
            ' matches what was stored.
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Pinhead Glass", mvar_f_Temp)
            AddPricingHistory("Pinhead Glass", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64261, mvar_f_Temp_ForHistory, False)


            ' The containing unit's width is the lookup key. It is held in a Single, so a
            ' fractional width such as 35.5 reaches LookupPricingDim unchanged.
            mvar_f_Temp = winPMC.ContainingUnit.Width
            ' Looks up the pinhead table in the current price book (m_iPriceBookID) keyed by that
            ' width. The result replaces the temp, and the second write and history entry follow,
            ' so history shows id 64261 before 64262.
            mvar_f_Temp = DataAccess.LookupPricingDim("Transom Ellipse Glass - Pinhead", "0", mvar_f_Temp, 0, Nothing, m_iPriceBookID)
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Pinhead Glass", mvar_f_Temp)
            AddPricingHistory("Pinhead Glass", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64262, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here
    End Sub

    ''' <summary>
    ''' Same two-step sequence as the pinhead routine, for "Triple Thermo" using the "Transom
    ''' Ellipse Glass - Triple LowE" table. The history ids 64286 and 64287 tell the constant entry
    ''' from the lookup entry.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63240(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'T.C. Case 64286
        If True Then
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Triple Thermo", mvar_f_Temp)
            AddPricingHistory("Triple Thermo", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64286, mvar_f_Temp_ForHistory, False)


            mvar_f_Temp = winPMC.ContainingUnit.Width
            mvar_f_Temp = DataAccess.LookupPricingDim("Transom Ellipse Glass - Triple LowE", "0", mvar_f_Temp, 0, Nothing, m_iPriceBookID)
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Triple Thermo", mvar_f_Temp)
            AddPricingHistory("Triple Thermo", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64287, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here
    End Sub

    ''' <summary>
    ''' Same sequence again for "Sandblast Glass" using the sandblast table, logged with id 64263
    ''' and then 64264.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63241(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'T.C. Case 64263
        If True Then
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Sandblast Glass", mvar_f_Temp)
            AddPricingHistory("Sandblast Glass", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64263, mvar_f_Temp_ForHistory, False)


            mvar_f_Temp = winPMC.ContainingUnit.Width
            mvar_f_Temp = DataAccess.LookupPricingDim("Transom Ellipse Glass - Sandblast", "0", mvar_f_Temp, 0, Nothing, m_iPriceBookID)
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Sandblast Glass", mvar_f_Temp)
            AddPricingHistory("Sandblast Glass", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64264, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here
    End Sub

    ''' <summary>
    ''' Each test here pairs an answer string with IsVisible of its question. A hidden question
    ''' therefore never contributes, even when it still holds a matching answer.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62931(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'T.C. Case 64202
        If (winProps.QV68_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso IsVisible(winProps.Q68_Frame_TransomFrameMaterial)) Then
            ' Wood and Welded PVC are different values of the same answer, so at most one of these
            ' two sub-routines runs per call.
            GeneratePriceMods_PB7_R63242(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here

        'T.C. Case 64206
        If (winProps.QV68_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q68_Frame_TransomFrameMaterial)) Then
            GeneratePriceMods_PB7_R63243(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        'T.C. Case 64204
        If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
            'Milestone events continue with:
            'T.C. Case 64206
            If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "None" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
                'Milestone events continue with:
                'T.C. Case 64205
                If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
                    Dim mvar_f_Temp As Single = 0
                    Dim mvar_f_Temp_ForHistory As Single
                    mvar_f_Temp += 999998
                    mvar_f_Temp_ForHistory = mvar_f_Temp
                    winPMC.setPriceModValue("Brickmould", mvar_f_Temp)
                    AddPricingHistory("Brickmould", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64202, mvar_f_Temp_ForHistory, False)

                End If
                'Case ends here
            End If
            'Case ends here
        End If
        'Case ends here


        'T.C. Case 64205
        If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
            ' The brickmould blocks from here on each compare the same answer against different
            ' strings. At most one of the amounts 124, 282 or 383 is written to "Brickmould" in a
            ' call.
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 124
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Brickmould", mvar_f_Temp)
            AddPricingHistory("Brickmould", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64203, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64204
        If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse _
        winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
            ' In VB, AndAlso binds tighter than OrElse, so this reads as (capped 1 1/4" and
            ' visible) or (capped 1 1/2" and visible). The doubled quote inside each literal is a
            ' single inch mark in the compared text.
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 282
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Brickmould", mvar_f_Temp)
            AddPricingHistory("Brickmould", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64204, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64201
        If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse _
        winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse _
        winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
            ' Three PVC brickmould variants share the amount 383. For example, the answer PVC
            ' Brickmould w/ J-Trim, Ext Sill 1 1/4" with a visible question writes 383 and logs id
            ' 64205.
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 383
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Brickmould", mvar_f_Temp)
            AddPricingHistory("Brickmould", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64205, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64205
        If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
            ' "Nail Fin Only" writes 71 under its own name, "Nail Fin". None of the Brickmould
            ' blocks above match this answer, so they write nothing in this case.
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 71
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Nail Fin", mvar_f_Temp)
            AddPricingHistory("Nail Fin", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64206, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 66180
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) OrElse _
        winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Chinchilla" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) OrElse _
        winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            ' Any of three glazing answers (Custom Door Glass, Chinchilla or Niagara) writes
            ' 999998 to "Custom Glass Price". This test does not depend on which frame branch ran
            ' at the top.
            Dim mvar_f_Temp As Single = 0
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Custom Glass Price", mvar_f_Temp)
            AddPricingHistory("Custom Glass Price", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64114, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here

    End Sub

    ''' <summary>
    ''' Wood frame sub-routine. Each glazing type answer dispatches to one routine, and the five
    ''' type tests compare a single answer against distinct strings, so at most one of them fires.
    ''' The glazing method tests are separate and can fire in addition.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63242(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'T.C. Case 63244
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63245(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here

        'T.C. Case 63247
        If (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) Then
            'Milestone events continue with:
            'T.C. Case 63248
            If (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) Then
                ' The Low E/Argon routine here runs only for Double Sealed Unit. The Triple Sealed
                ' Unit case below calls a different routine for the same energetic glass answer.
                GeneratePriceMods_PB7_R63246(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            'Case ends here
        End If
        'Case ends here


        'Milestone events continue with:
        'T.C. Case 63150
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63247(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        'T.C. Case 63137
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63248(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        'T.C. Case 63152
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63249(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        'T.C. Case 63151
        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB7_R63250(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here

        'T.C. Case 63248
        If (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) Then
            'Milestone events continue with:
            'T.C. Case 63253
            If (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) Then
                ' Triple Sealed Unit with Low E/Argon. It reads the same two answers as the double
                ' sealed case, but the method strings differ, so only one of the two routines
                ' runs.
                GeneratePriceMods_PB7_R63251(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            'Case ends here
        End If
        'Case ends here


        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' While the NotSet flag is true, the condition is evaluated through CustomCondition
            ' with the container and price book. The result is cached on winProps, so later calls
            ' for the same winProps read the stored value.
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' Without clearing this flag, CustomCondition would run again on every call for the
            ' same winProps.
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        'T.C. Case 66039
        If winProps.CF_isTopliteHeight61199 Then
            ' This test reads the cached result, so it must come after the block above that fills
            ' it in. Otherwise the value read would be whatever winProps held before evaluation.
            GeneratePriceMods_PB7_R66069(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' Same caching pattern for the 12 to 19.99 range. Each range has its own flag and
            ' result pair, so evaluating one range leaves the others untouched.
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        'T.C. Case 66040
        If winProps.CF_isTopliteHeight121999 Then
            GeneratePriceMods_PB7_R66070(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Range 20 to 27.99, cached the same way. Which ranges hold is decided inside
            ' CustomCondition from the range text in the condition string.
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        'T.C. Case 66041
        If winProps.CF_isTopliteHeight202799 Then
            GeneratePriceMods_PB7_R66071(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Range 28 to 36. Each height routine runs on its own result, so this code does not
            ' prevent more than one height routine from running.
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        'T.C. Case 66042
        If winProps.CF_isTopliteHeight2836 Then
            GeneratePriceMods_PB7_R66072(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Case ends here


        Dim mvar_f_Temp As Single

        'T.C. Case 64169
        If (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
            ' mvar_f_Temp is declared once at method scope for the remaining blocks. Each block
            ' resets it to 0 or overwrites it with a computed width before use, so no value
            ' carries over from an earlier block.
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp = 0
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Interior Capping", mvar_f_Temp)
            AddPricingHistory("Interior Capping", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64197, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64167
        If (winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial) OrElse _
        winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial)) Then
            ' For PVC or Aluminum Capped Outside, this writes 999998 first. The matching lookup
            ' block below then writes "Exterior Capping" again, so history shows id 64198 followed
            ' by 64200 or 64201.
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp = 0
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Exterior Capping", mvar_f_Temp)
            AddPricingHistory("Exterior Capping", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64198, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64168
        If (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
            ' Interior capping keeps the same order: with PVC Capped Inside, the 999998 block
            ' above runs first, then this one. Frame Width from the MAIN dimension set is rounded
            ' to the nearest 0.01, so 47.236 becomes 47.24 before the lookup.
            mvar_f_Temp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.MAIN, _
            RoundingDirections.NEAREST, 0.01, RoundingDirections.NEAREST, 0.01, "Frame Width")
            ' The rounded frame width is the key into the "Transom Rect Interior Capping Wood"
            ' table for the current price book.
            mvar_f_Temp = DataAccess.LookupPricingDim("Transom Rect Interior Capping Wood", "0", mvar_f_Temp, 0, Nothing, m_iPriceBookID)
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Interior Capping", mvar_f_Temp)
            AddPricingHistory("Interior Capping", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64199, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64164
        If (winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial)) Then
            mvar_f_Temp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.MAIN, _
            RoundingDirections.NEAREST, 0.01, RoundingDirections.NEAREST, 0.01, "Frame Width")
            ' PVC exterior capping uses the PVC table, while the Aluminum block below uses its own
            ' table. Both compare the same answer, so only one of them runs.
            mvar_f_Temp = DataAccess.LookupPricingDim("Transom Rect Exterior Capping PVC", "0", mvar_f_Temp, 0, Nothing, m_iPriceBookID)
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Exterior Capping", mvar_f_Temp)
            AddPricingHistory("Exterior Capping", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64200, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64165
        If (winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial)) Then
            mvar_f_Temp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.MAIN, _
            RoundingDirections.NEAREST, 0.01, RoundingDirections.NEAREST, 0.01, "Frame Width")
            ' The aluminum lookup result is written to "Exterior Capping" and logged as 64201,
            ' after the 999998 entry from the earlier block.
            mvar_f_Temp = DataAccess.LookupPricingDim("Transom Rect Exterior Capping Aluminum", "0", mvar_f_Temp, 0, Nothing, m_iPriceBookID)
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Exterior Capping", mvar_f_Temp)
            AddPricingHistory("Exterior Capping", mvar_f_Temp, iUnit, -1, -1, -1, "=", 64201, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here


        'T.C. Case 64276
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth)) Then
            ' Any answer other than "Unanswered" triggers this entry. An empty or unexpected
            ' answer string therefore also writes 999998 when the question is visible.
            Dim mvar_f_Temp_ForHistory As Single
            mvar_f_Temp = 0
            mvar_f_Temp += 999998
            mvar_f_Temp_ForHistory = mvar_f_Temp
            winPMC.setPriceModValue("Interior Frame Extension", mvar_f_Temp)
            AddPricingHistory("Interior Frame Extension", mvar_f_Temp, iUnit, -1, -1, -1, "=", 66179, mvar_f_Temp_ForHistory, False)

        End If
        'Case ends here

    End Sub

#End Region

End Class
