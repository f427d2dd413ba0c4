' Prices a slider unit's interior frame extension from three answers on the window: the extension
' width, how many sides it is applied to, and the interior material. Each answer counts only while
' its question is visible. GeneratePriceMods_PB7_R62968 runs sixteen independent If blocks in
' order. Each matching block takes the containing unit's width, looks up a price for that width in
' one named table of the current price book, and stores it on the container under "Interior Frame
' Extension". It then writes a pricing history row. Fixed widths come from the Q14 answer and
' custom widths from the Q17 numeric value, and nothing is written when no block matches.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    'This function was carried forward from Associate Window Groups
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R62968(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Slider-PVC-Fusion 8-1/4 Int-Ext Jamb
        Dim priceModValue As Single
        ' LookupPrice holds the table result, while priceModValue first carries the unit width
        ' into the lookup and is then overwritten with the price, so no block should read it
        ' expecting the width afterwards.
        Dim LookupPrice As Single
        ' Answers are compared as whole strings, and the doubled quote is an escaped inch mark, so
        ' the stored answer must read 8 1/4" (Extended to Interior) in full; under the default
        ' binary compare, case and spacing must match too. AndAlso calls IsVisible only when the
        ' text matches, and the visibility test keeps an answer left on a hidden question from
        ' adding a charge.
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then       'Q14 301675

            ' The three nested Ifs act as one AndAlso chain: width, application method and
            ' material must all match and all three questions must be visible before anything is
            ' priced.
            If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                    ' The unit width is the only real dimension sent to the lookup; the string "0"
                    ' and the two numeric zeros are passed the same way in every block, so only
                    ' the table name and width vary.
                    priceModValue = winPMC.ContainingUnit.Width
                    ' DirectCast needs this object to be a VSAPKLibrary at run time and throws
                    ' InvalidCastException otherwise; m_iPriceBookID picks the price book the
                    ' named table is read from.
                    LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 PVC 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                    ' After this assignment both priceModValue and LookupPrice hold the same
                    ' price, which is why the history call below receives that value twice.
                    priceModValue = LookupPrice
                    ' Every block writes the same key. The blocks are not chained with Else, so if
                    ' two match, the later call is the last one made for that key. Fixed-width
                    ' blocks exclude each other because Q14 holds one answer, but a Q17
                    ' custom-width block can also match when both Q14 and Q17 are visible.
                    winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                    ' The integer after "=" differs in each of the sixteen blocks, so a history
                    ' row shows which block produced the charge; here 64083 marks 8 1/4 inch, 3
                    ' sides, PVC capped.
                    AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64083, LookupPrice, False)

                End If

            End If
        End If

        'Window Group 300524
        'Question Slider-PVC-Fusion 9-1/4 Int-Ext Jamb
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then       'Q14 301676

            ' Same three-part test as the block above, but for the 9 1/4 inch width, 3 sides and
            ' PVC capped interior.
            If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                    priceModValue = winPMC.ContainingUnit.Width
                    ' The 9 1/4 inch PVC 3-sides price has its own table, unlike the wood case
                    ' below, which shares one table for both widths.
                    LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 1-4 PVC 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                    priceModValue = LookupPrice
                    winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                    ' 88387 tags history rows from the 9 1/4 inch PVC 3-sides block.
                    AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 88387, LookupPrice, False)

                End If

            End If
        End If

        'Window Group 300524
        'Question 8 1/4 Wood 3-sides
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse
           (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then

            ' Either half of the OrElse is enough: 8 1/4 or 9 1/4 inch, applied to 3 sides, with a
            ' wood interior. Both widths are priced from one wood table, so the width answer
            ' changes which half matches but not the price source.
            priceModValue = winPMC.ContainingUnit.Width
            ' Worked case: a 9 1/4 inch, 3-sided, wood-inside unit fails the first half and passes
            ' the second, and is priced from this shared table at the unit's width.
            LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

            priceModValue = LookupPrice
            winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
            ' 64084 tags history rows for wood 3-sides at either 8 1/4 or 9 1/4 inch.
            AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64084, LookupPrice, False)

        End If

        'Window Group 300524
        'Question 8 1/4 Pvc 4 sides-Fusion
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then       'Q14 301676

            ' Differs from the first block only in requiring "Applied 4 Sides", so a 4-sided PVC
            ' extension draws on a separate table from the 3-sided one.
            If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                    priceModValue = winPMC.ContainingUnit.Width
                    ' 8 1/4 inch PVC extension applied to 4 sides, priced by unit width.
                    LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 PVC 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                    priceModValue = LookupPrice
                    winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                    AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64085, LookupPrice, False)

                End If

            End If
        End If

        'Window Group 300524
        'Question Slider-PVC-Fusion 9-1/4 Int-Ext Jamb
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then       'Q14 301676

            ' 9 1/4 inch, 4 sides, PVC capped: the last fixed-width PVC case that uses nested Ifs
            ' rather than one combined condition.
            If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                    priceModValue = winPMC.ContainingUnit.Width
                    LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 1-4 PVC 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                    priceModValue = LookupPrice
                    winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                    ' 88388 tags history rows for the 9 1/4 inch PVC 4-sides block.
                    AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 88388, LookupPrice, False)

                End If

            End If
        End If


        'Window Group 300524
        'Question 8 1/4 Wood 4-sides
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse
           (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then

            priceModValue = winPMC.ContainingUnit.Width
            ' One wood 4-sides table serves both 8 1/4 and 9 1/4 inch widths.
            LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

            priceModValue = LookupPrice
            winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
            AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64086, LookupPrice, False)

        End If

        'Window Group 300524
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse
           (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then

            priceModValue = winPMC.ContainingUnit.Width
            ' 9 3/4 and 10 inch wood 4-sided extensions share this table.
            LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

            priceModValue = LookupPrice
            winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
            AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64829, LookupPrice, False)

        End If

        'Window Group 300524
        'Question Slider-PVC-Fusion 9 3/4 Int-Ext Jamb
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse
           (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then

            priceModValue = winPMC.ContainingUnit.Width
            ' Both the 9 3/4 and the 10 inch PVC 4-sides answers are priced from this table.
            LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 PVC 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

            priceModValue = LookupPrice
            winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
            ' 64832 tags history rows from this block.
            AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64832, LookupPrice, False)

        End If


        'Window Group 300524
        'Question 9 3/4 Wood 3-sides
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse
           (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then

            priceModValue = winPMC.ContainingUnit.Width
            ' Shared wood 3-sides table for the two widest fixed answers.
            LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

            priceModValue = LookupPrice
            winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
            AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64831, LookupPrice, False)

        End If

        'Window Group 300524
        If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse
           (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso
            winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso
            winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then

            priceModValue = winPMC.ContainingUnit.Width
            ' As with the 4-sided case, the 10 inch PVC 3-sides answer also uses this 9 3/4 table.
            LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 PVC 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

            priceModValue = LookupPrice
            winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
            AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64833, LookupPrice, False)

        End If

        'Window Group 300524
        'Question Slider-PVC-Fusion Custom 3/4 Int-Ext Jamb
        If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

            ' Worked range: 0.5 and 2.0 both pass, 1.25 passes, 0.49 fails and matches no custom
            ' block at all, so no custom charge is written for it.
            If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

                ' In the 0.5 to 2.0 range the application method and the material still pick among
                ' four separate tables, unlike the wider custom range below.
                If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                    If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                        priceModValue = winPMC.ContainingUnit.Width
                        ' PVC, 3 sides, custom width up to 2 inches, priced by unit width; the
                        ' custom width itself is not passed to the lookup, it only selects the
                        ' table.
                        LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                        priceModValue = LookupPrice
                        winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                        ' 64089 through 64092 tag the four small custom-width combinations in the
                        ' order they appear.
                        AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64089, LookupPrice, False)

                    End If

                End If
            End If
        End If

        'Window Group 300524
        'Question Slider-Wood-Fusion Custom 3/4 Int-Ext Jamb
        If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

            If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

                If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                    ' Same custom range and 3 sides, but a wood interior.
                    If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                        priceModValue = winPMC.ContainingUnit.Width
                        ' Wood 3-sides table for small custom widths.
                        LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                        priceModValue = LookupPrice
                        winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                        AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64090, LookupPrice, False)

                    End If

                End If
            End If
        End If

        'Window Group 300524
        'Question Slider-PVC-Fusion Custom 3/4 Int-Ext Jamb
        If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

            If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

                ' Small custom width applied to 4 sides with a PVC capped interior.
                If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                    If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                        priceModValue = winPMC.ContainingUnit.Width
                        ' PVC 4-sides table for small custom widths.
                        LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                        priceModValue = LookupPrice
                        winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                        AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64091, LookupPrice, False)

                    End If

                End If
            End If
        End If


        'Window Group 300524
        'Question Slider-Wood-Fusion Custom 3/4 Int-Ext Jamb
        If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

            If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

                If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                    ' Small custom width, 4 sides, wood interior: the last of the four
                    ' combinations in this range.
                    If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then        'Q15 301526

                        priceModValue = winPMC.ContainingUnit.Width
                        ' Wood 4-sides table for small custom widths.
                        LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                        priceModValue = LookupPrice
                        winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                        AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64092, LookupPrice, False)

                    End If

                End If
            End If
        End If


        'Window Group 300524
        'Question Slider-PVC-Fusion Custom 3 to 12 Int-Ext Jamb
        If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

            ' The strict greater-than keeps this range from overlapping the small one: 2.0 is
            ' priced only above, while 2.01 up to 12.0 lands here, so one custom value selects at
            ' most one range.
            If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

                ' No material test here, so PVC, wood or any other interior answer shares one
                ' 3-sides table across the 2 to 12 inch range.
                If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                    priceModValue = winPMC.ContainingUnit.Width
                    ' Single 3-sides table for large custom widths, looked up by unit width.
                    LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 3 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                    priceModValue = LookupPrice
                    winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                    ' 64087 tags history rows from the large custom 3-sides block.
                    AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64087, LookupPrice, False)

                End If
            End If
        End If

        'Window Group 300524
        'Question Slider-PVC-Fusion Custom 3 to 12 Int-Ext Jamb
        If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

            ' Mirror of the previous block for extensions applied to 4 sides.
            If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then       'Q17 301678

                ' Again the material is not checked, so every interior shares the 4-sides
                ' large-custom table.
                If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then '301677   

                    priceModValue = winPMC.ContainingUnit.Width
                    ' Single 4-sides table for large custom widths, looked up by unit width.
                    LookupPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 4 sides", "0", priceModValue, 0, 0, m_iPriceBookID)

                    priceModValue = LookupPrice
                    winPMC.SetPriceModValue("Interior Frame Extension", priceModValue)
                    ' 64088 tags this last block. If no block matched, the method returns without
                    ' calling SetPriceModValue or AddPricingHistory.
                    AddPricingHistory("Interior Frame Extension", priceModValue, iUnit, -1, -1, -1, "=", 64088, LookupPrice, False)

                End If
            End If
        End If

    End Sub

End Class
