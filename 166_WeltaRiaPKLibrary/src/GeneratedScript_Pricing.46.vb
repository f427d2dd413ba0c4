Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.Data
Imports WeltaRia.VSB1
Imports WeltaRia.VSB3


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Script Pricing Mods - Window Set"

#Region "Script Pricing Mods - Window Set Component"

#Region "Script Pricing Mods - Window"

    ''' <summary>
    ''' This method holds fixed base prices for a few exact frame sizes, not bands. A unit of any
    ''' other size is left untouched by this method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60090(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This is an exact match on width and height. 32.8125, 38.3125, 79.1875 and 81.1875 are
        ' whole sixteenths and are exact in Single, so equality holds only when the stored size is
        ' exactly that value. For example, a width of 32.8 matches none of these rules. The rule
        ' also needs both the D9_FrameWidthFree and D8_FrameHeightFree questions visible.
        If (winProps.DV9_FrameWidthValue = 32.8125F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV8_FrameHeightValue = 79.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 60090
            fBase += 907
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            ' The "=" sign records that Base Price was set to this amount, as opposed to the "-"
            ' used where an amount is subtracted. fBase and fPrice are equal here, so the mod
            ' value and the rule price in the history are the same number.
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 60090, fPrice)

            'END OF SET RULE PRICE - Defect # 60090
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue = 38.3125F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV8_FrameHeightValue = 79.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 60091
            fBase += 1006.5
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 60091, fPrice)

            'END OF SET RULE PRICE - Defect # 60091
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        ' Both rules below share this one condition, so both run in turn and both are written to
        ' history. fBase is reset to zero between them, so rule 60093 starts from zero instead of
        ' adding 1014.5 onto 915.
        If (winProps.DV9_FrameWidthValue = 38.3125F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV8_FrameHeightValue = 81.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 60092
            fBase += 915
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 60092, fPrice)

            'END OF SET RULE PRICE - Defect # 60092
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

            fBase = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 60093
            fBase += 1014.5
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 60093, fPrice)

            'END OF SET RULE PRICE - Defect # 60093
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60242(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' "3 sides" and "4 Sides" are separate exact answers, so at most one of the two J trim
        ' rules fires. Both rules write the same "Interior PVC J Trim" mod.
        If (winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides") AndAlso (IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34)) Then
            Dim fPrice As Single
            ' fBase starts as the unit width only to serve as the lookup key. The lookup result
            ' then replaces it, so the amount stored in the mod is a price, not a width.
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START INTERIOR PVC J TRIM 3-4 SIDES
            fBase = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 3 Sd", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            ' Width is the only varying key in the lookup. The other arguments are fixed at "0",
            ' 0, 0 and the active price book, so the same width looked up under another price book
            ' can return a different amount.
            fPrice = fBase
            winPMC.SetPriceModValue("Interior PVC J Trim", fBase)
            AddPricingHistory("Interior PVC J Trim", fBase, iUnit, , , , "=", 60241, fPrice)

            'END INTERIOR PVC J TRIM 3-4 SIDES
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides") AndAlso (IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34)) Then
            Dim fPrice As Single
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START INTERIOR PVC J TRIM 3-4 SIDES
            fBase = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 4 Sd", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            fPrice = fBase
            winPMC.SetPriceModValue("Interior PVC J Trim", fBase)
            AddPricingHistory("Interior PVC J Trim", fBase, iUnit, , , , "=", 60239, fPrice)

            'END INTERIOR PVC J TRIM 3-4 SIDES
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        ' Capping depends only on the frame material answer, so a unit can carry both a J trim mod
        ' and an Interior Capping mod.
        If (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
            Dim fPrice As Single
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START INTERIOR CAPPING
            fBase = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior Capping", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            fPrice = fBase
            winPMC.SetPriceModValue("Interior Capping", fBase)
            AddPricingHistory("Interior Capping", fBase, iUnit, , , , "=", 60240, fPrice)

            'END INTERIOR CAPPING
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

    ''' <summary>
    ''' This method has the same structure as R60242 but uses slider price tables. The three
    ''' conditions are independent, and the two J trim answers cannot both match. Because of that,
    ''' the capping check sitting between them changes only the order of history entries.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60238(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides") AndAlso (IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34)) Then
            Dim fPrice As Single
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START INTERIOR PVC J TRIM 3-4 SIDES
            fBase = DataAccess.LookupPricingDim("Slider Odyssey Interior J Trim 3 sides", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            fPrice = fBase
            winPMC.SetPriceModValue("Interior PVC J Trim", fBase)
            AddPricingHistory("Interior PVC J Trim", fBase, iUnit, , , , "=", 59471, fPrice)

            'END INTERIOR PVC J TRIM 3-4 SIDES
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
            Dim fPrice As Single
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START INTERIOR CAPPING
            fBase = DataAccess.LookupPricingDim("Slider Odyssey Interior Capping PVC", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            fPrice = fBase
            winPMC.SetPriceModValue("Interior Capping", fBase)
            AddPricingHistory("Interior Capping", fBase, iUnit, , , , "=", 59468, fPrice)

            'END INTERIOR CAPPING
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides") AndAlso (IsVisible(winProps.Q14_Frame_InteriorPVCJTrim34)) Then
            Dim fPrice As Single
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START INTERIOR PVC J TRIM 3-4 SIDES
            fBase = DataAccess.LookupPricingDim("Slider Odyssey Interior J Trim 4 sides", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            fPrice = fBase
            winPMC.SetPriceModValue("Interior PVC J Trim", fBase)
            AddPricingHistory("Interior PVC J Trim", fBase, iUnit, , , , "=", 59472, fPrice)

            'END INTERIOR PVC J TRIM 3-4 SIDES
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

    ''' <summary>
    ''' This is the entry point for the garden door rules. It only dispatches by series and door
    ''' model and sets no price itself.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R56136(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' These checks are independent rather than an If/ElseIf chain. A series 19 unit whose door
        ' model also matches one of the names below runs both rule sets, in this order. The model
        ' names are compared as exact strings and must match the stored answer text.
        If (winProps.iSeriesID = 19) Then
            GeneratePriceMods_PB4_R59512(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV2_Garden_DoorModelAnswer = "Prima") Then
            GeneratePriceMods_PB4_R59521(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV2_Garden_DoorModelAnswer = "Eclispe") Then
            GeneratePriceMods_PB4_R59546(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59512(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The two conditions are complementary, so exactly one of R60221 or R59952 runs for each
        ' unit.
        If (winProps.iPType <> ProductTypes.S27PimaProEntrySystem) Then
            GeneratePriceMods_PB4_R60221(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.S27PimaProEntrySystem) Then
            GeneratePriceMods_PB4_R59952(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' This method routes to a base price table by jamb depth and then adjusts Sill Finish. The
    ''' sill step comes last in this method, after either base price table has run.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60221(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Jamb depth picks the price table. 5 3/8" goes to R59337, and 6 5/8" and 7 1/4" share
        ' R59340. The doubled quote is the inch mark inside the string, so the answer must contain
        ' it to match. Any other depth sets no base price here, but the sill finish step below
        ' still runs.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            GeneratePriceMods_PB4_R59337(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = _
                                            "7 1/4""") Then
            GeneratePriceMods_PB4_R59340(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Any sill finish answer other than "Unanswered" takes this path, not only clear anodized.
        ' On the call path through R59512, iSeriesID is always 19 here.
        If (winProps.iSeriesID = 19) AndAlso (winProps.QV16_Frame_SillFinishAnswer <> "Unanswered") Then
            Dim fPrice As Single
            Dim fBase As Single = winPMC.ContainingUnit.Width

            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SILL FINISH CLEAR ANODIZED
            fBase = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", _
                        "0", fBase, 0, 0, m_iPriceBookID)
            fPrice = fBase
            ' The clear anodized amount is taken off whatever Sill Finish already holds instead of
            ' replacing it, so the result depends on the Sill Finish value present when this line
            ' runs. Example: a held Sill Finish of 120 and a looked-up 45 leave 75. fPrice keeps
            ' the 45, so the history shows the amount removed, with the "-" sign.
            fBase = winPMC.GetPriceModValue("Sill Finish") - fBase
            winPMC.SetPriceModValue("Sill Finish", fBase)
            AddPricingHistory("Sill Finish", fBase, iUnit, , , , "-", 59374, fPrice)

            'END SILL FINISH CLEAR ANODIZED
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59337(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Height splits at 79.1875. Heights up to and including it go to R59338, and anything
        ' above goes to R59339. A height of zero or less matches neither branch, so no base price
        ' is set.
        If (winProps.DV8_FrameHeightValue <= 79.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) AndAlso (winProps.DV8_FrameHeightValue > 0) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            GeneratePriceMods_PB4_R59338(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV8_FrameHeightValue > 79.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            GeneratePriceMods_PB4_R59339(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59338(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Width bands are open below and closed above, and each band edge is exact in Single. A
        ' width of 59.375 lands in the first band and 59.4375 in the second. A width of zero or
        ' less, or above 121.9375, gets no base price from this method.
        If (winProps.DV9_FrameWidthValue > 0) AndAlso (winProps.DV9_FrameWidthValue <= 59.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59518
            fBase += 1323
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59518, fPrice)

            'END OF SET RULE PRICE - Defect # 59518
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 59.375F) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59517
            fBase += 1405
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59517, fPrice)

            'END OF SET RULE PRICE - Defect # 59517
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso (winProps.DV9_FrameWidthValue <= 83.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59516
            fBase += 1856
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59516, fPrice)

            'END OF SET RULE PRICE - Defect # 59516
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 83.375F) AndAlso (winProps.DV9_FrameWidthValue <= 94.25F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59515
            fBase += 2301
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59515, fPrice)

            'END OF SET RULE PRICE - Defect # 59515
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 94.25F) AndAlso (winProps.DV9_FrameWidthValue <= 102.4375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59514
            fBase += 2589
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59514, fPrice)

            'END OF SET RULE PRICE - Defect # 59514
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 102.4375F) AndAlso (winProps.DV9_FrameWidthValue <= 121.9375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59513
            fBase += 2867
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59513, fPrice)

            'END OF SET RULE PRICE - Defect # 59513
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59339(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' A width of zero or less, or above 121.9375, gets no base price here.
        If (winProps.DV9_FrameWidthValue > 0) AndAlso (winProps.DV9_FrameWidthValue <= 59.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38362
            fBase += 1335
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38362, fPrice)

            'END OF SET RULE PRICE - Defect # 38362
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        ' From this band up, the width band also needs the D9_FrameWidthFree question visible,
        ' which the first band does not check.
        If (winProps.DV9_FrameWidthValue > 59.375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38367
            fBase += 1419
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38367, fPrice)

            'END OF SET RULE PRICE - Defect # 38367
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 83.375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38372
            fBase += 1856
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38372, fPrice)

            'END OF SET RULE PRICE - Defect # 38372
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 83.375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 94.25F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38377
            fBase += 2301
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38377, fPrice)

            'END OF SET RULE PRICE - Defect # 38377
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 94.25F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 102.4375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38382
            fBase += 2589
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38382, fPrice)

            'END OF SET RULE PRICE - Defect # 38382
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 102.4375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 121.9375F) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38387
            fBase += 2867
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38387, fPrice)

            'END OF SET RULE PRICE - Defect # 38387
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59340(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The height split is the same as in R59337. Heights up to and including 79.1875 go to
        ' R59341, heights above go to R59342, and zero or less matches neither.
        If (winProps.DV8_FrameHeightValue <= 79.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) AndAlso (winProps.DV8_FrameHeightValue > 0) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            GeneratePriceMods_PB4_R59341(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV8_FrameHeightValue > 79.1875F) AndAlso (IsVisible(winProps.D8_FrameHeightFree)) Then
            GeneratePriceMods_PB4_R59342(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59341(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' A width of zero or less, or above 121.9375, gets no base price here.
        If (winProps.DV9_FrameWidthValue > 0) AndAlso (winProps.DV9_FrameWidthValue <= 59.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 38397
            fBase += 1350
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 38397, fPrice)

            'END OF SET RULE PRICE - Defect # 38397
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 59.375F) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59343
            fBase += 1435
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59343, fPrice)

            'END OF SET RULE PRICE - Defect # 59343
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso (winProps.DV9_FrameWidthValue <= 83.375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59345
            fBase += 1883
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59345, fPrice)

            'END OF SET RULE PRICE - Defect # 59345
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 83.375F) AndAlso (winProps.DV9_FrameWidthValue <= 94.25F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59347
            fBase += 2330
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59347, fPrice)

            'END OF SET RULE PRICE - Defect # 59347
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 94.25F) AndAlso (winProps.DV9_FrameWidthValue <= 102.4375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59349
            fBase += 2621
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59349, fPrice)

            'END OF SET RULE PRICE - Defect # 59349
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
        If (winProps.DV9_FrameWidthValue > 102.4375F) AndAlso (winProps.DV9_FrameWidthValue <= 121.9375F) Then
            Dim fPrice As Single
            Dim fBase As Single = 0
            ' BEGIN USER vvvvvvvvvvvvv DO NOT MODIFY ABOVE COMMENTS vvvvvvvvvvvvv 

            'START SET RULE PRICE - Defect # 59351
            fBase += 2898
            fPrice = fBase
            winPMC.SetPriceModValue("Base Price", fBase)
            AddPricingHistory("Base Price", fBase, iUnit, , , , "=", 59351, fPrice)

            'END OF SET RULE PRICE - Defect # 59351
            ' END USER ^^^^^^^^^^^^^ DO NOT MODIFY BELOW COMMENTS ^^^^^^^^^^^^^^^

        End If
    End Sub

#End Region

#End Region

#End Region

End Class
