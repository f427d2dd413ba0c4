' Prices six glass options for a unit, one private routine per glass name, and each routine
' follows the same steps. It first stores the fixed value 999999 under its glass name in the
' unit's PriceModContainer. It then checks the window's frame height against four bands: 6 up to
' 12, 12 up to 20, 20 up to 28, and 28 through 36. For the one band that matches, it looks up a
' new value by the containing unit's width and stores that under the same name. Every value stored
' is also logged through AddPricingHistory, so the history for a unit can hold two entries for one
' glass name.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Private Methods"


    ''' <summary>
    ''' Prices "Bronze Glass" for unit iUnit in winPMC: a fixed default first, then at most one
    ''' width-based lookup chosen by frame height.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R62550(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' fModVal carries the value being built and stored, and fLUVal copies it so the history
        ' call gets it as its own argument.
        Dim fModVal As Single
        Dim fLUVal As Single


        ' The condition is the constant True, so this default block runs on every call and always
        ' before any band block.
        If True Then
            fModVal = 0

            ' Adds 999999 to zero, so the default is exactly 999999, which a Single holds without
            ' rounding.
            fModVal = fModVal + 999999
            fLUVal = fModVal
            winPMC.SetPriceModValue("Bronze Glass", fModVal)
            ' Logs the default with the fixed rule number 62549; each band below passes its own
            ' number, so history entries can be told apart by step.
            Me.AddPricingHistory("Bronze Glass", fModVal, iUnit, -1, -1, -1, "=", 62549, fLUVal, False)
        End If

        ' The band bounds are half-open except the last, so no height falls in two bands and at
        ' most one lookup overrides the default. For example, a height of 11.9 matches here, while
        ' a height of 12 fails "< 12" and falls through to the next band.
        If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then
            ' The input to the lookup is the containing unit's width, not the window's own size;
            ' the frame height only picks which table is used.
            fModVal = winPMC.ContainingUnit.Width

            ' Reads the value from the "Transom Rect Bronze Grey" table by width, within the price
            ' book in m_iPriceBookID. The call needs Me to be a WeltaRia.VSAPKLibrary at run time,
            ' otherwise the CType cast throws.
            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            ' Stores the looked-up value under the same name the default used, after the default
            ' has been stored.
            winPMC.SetPriceModValue("Bronze Glass", fModVal)
            Me.AddPricingHistory("Bronze Glass", fModVal, iUnit, -1, -1, -1, "=", 62551, fLUVal, False)
        End If

        ' A height of 12 through just under 20 uses the H12 table; heights exactly 12 land here
        ' and not in the band above.
        If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H12", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Bronze Glass", fModVal)
            Me.AddPricingHistory("Bronze Glass", fModVal, iUnit, -1, -1, -1, "=", 62552, fLUVal, False)
        End If

        ' A height of 20 through just under 28 uses the H20 table.
        If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H20", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Bronze Glass", fModVal)
            Me.AddPricingHistory("Bronze Glass", fModVal, iUnit, -1, -1, -1, "=", 62553, fLUVal, False)
        End If

        ' This last band includes 36 itself. Heights below 6 or above 36 match no band, so the
        ' only value stored for "Bronze Glass" stays 999999.
        If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H28", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Bronze Glass", fModVal)
            Me.AddPricingHistory("Bronze Glass", fModVal, iUnit, -1, -1, -1, "=", 62554, fLUVal, False)
        End If
    End Sub 'GeneratePriceMods_PB4_R62550 


    ''' <summary>
    ''' Same steps as the routine above, but for "Low E Argon Glass", using the "Transom Rect LowE"
    ''' tables.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R62493(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fModVal As Single
        Dim fLUVal As Single


        If True Then
            fModVal = 0

            fModVal = fModVal + 999999
            fLUVal = fModVal
            winPMC.SetPriceModValue("Low E Argon Glass", fModVal)
            ' The default is logged with rule number 62503, while the bands log 62492 and 62494 to
            ' 62496.
            Me.AddPricingHistory("Low E Argon Glass", fModVal, iUnit, -1, -1, -1, "=", 62503, fLUVal, False)
        End If

        ' A height of 8 matches only this band, so the value stored after the default comes from
        ' the plain "Transom Rect LowE" table at the unit's width.
        If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Low E Argon Glass", fModVal)
            Me.AddPricingHistory("Low E Argon Glass", fModVal, iUnit, -1, -1, -1, "=", 62492, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE H12", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Low E Argon Glass", fModVal)
            Me.AddPricingHistory("Low E Argon Glass", fModVal, iUnit, -1, -1, -1, "=", 62494, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then
            fModVal = winPMC.ContainingUnit.Width

            ' The H20 table serves heights of at least 20 and below 28; a height of exactly 28
            ' skips this and takes the H28 block.
            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE H20", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Low E Argon Glass", fModVal)
            Me.AddPricingHistory("Low E Argon Glass", fModVal, iUnit, -1, -1, -1, "=", 62495, fLUVal, False)
        End If

        ' The upper bound is inclusive, so 36 is still priced from the H28 table, while 36.5
        ' leaves only the 999999 default.
        If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE H28", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Low E Argon Glass", fModVal)
            Me.AddPricingHistory("Low E Argon Glass", fModVal, iUnit, -1, -1, -1, "=", 62496, fLUVal, False)
        End If
    End Sub 'GeneratePriceMods_PB4_R62493 


    ''' <summary>
    ''' Prices "Grey Glass" with the same four "Transom Rect Bronze Grey" tables that the "Bronze
    ''' Glass" routine uses. A given width and height give the same lookup inputs for both names;
    ''' only the name stored and the history numbers differ.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R62548(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fModVal As Single
        Dim fLUVal As Single


        If True Then
            fModVal = 0

            fModVal = fModVal + 999999
            fLUVal = fModVal
            winPMC.SetPriceModValue("Grey Glass", fModVal)
            ' The default uses history number 62543; the bands use 62544, 62545, 62555 and 62547.
            Me.AddPricingHistory("Grey Glass", fModVal, iUnit, -1, -1, -1, "=", 62543, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then
            fModVal = winPMC.ContainingUnit.Width

            ' Same table and arguments as the first band of the Bronze routine, so for a unit 30
            ' wide both glass names are looked up at width 30 in the same table.
            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Grey Glass", fModVal)
            Me.AddPricingHistory("Grey Glass", fModVal, iUnit, -1, -1, -1, "=", 62544, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H12", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Grey Glass", fModVal)
            Me.AddPricingHistory("Grey Glass", fModVal, iUnit, -1, -1, -1, "=", 62545, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H20", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Grey Glass", fModVal)
            Me.AddPricingHistory("Grey Glass", fModVal, iUnit, -1, -1, -1, "=", 62555, fLUVal, False)
        End If

        ' An inclusive top band of 28 through 36, matching the other routines.
        If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H28", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Grey Glass", fModVal)
            Me.AddPricingHistory("Grey Glass", fModVal, iUnit, -1, -1, -1, "=", 62547, fLUVal, False)
        End If
    End Sub 'GeneratePriceMods_PB4_R62548 


    ''' <summary>
    ''' Prices "Glue Chip Glass" from the "Transom Rect Glue Chip" tables, with the same height
    ''' bands and the same default-then-override order.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R62529(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fModVal As Single
        Dim fLUVal As Single


        If True Then
            fModVal = 0

            fModVal = fModVal + 999999
            fLUVal = fModVal
            winPMC.SetPriceModValue("Glue Chip Glass", fModVal)
            ' The default is logged as 62524 and the bands as 62525 through 62528.
            Me.AddPricingHistory("Glue Chip Glass", fModVal, iUnit, -1, -1, -1, "=", 62524, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Glue Chip Glass", fModVal)
            Me.AddPricingHistory("Glue Chip Glass", fModVal, iUnit, -1, -1, -1, "=", 62525, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then
            fModVal = winPMC.ContainingUnit.Width

            ' The H12 variant applies from 12 up to but not including 20; at 19.99 it still
            ' applies, and at 20 the H20 block below runs instead.
            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip H12", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Glue Chip Glass", fModVal)
            Me.AddPricingHistory("Glue Chip Glass", fModVal, iUnit, -1, -1, -1, "=", 62526, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip H20", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Glue Chip Glass", fModVal)
            Me.AddPricingHistory("Glue Chip Glass", fModVal, iUnit, -1, -1, -1, "=", 62527, fLUVal, False)
        End If

        ' Heights from 28 up to and including 36 use the H28 Glue Chip table.
        If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip H28", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Glue Chip Glass", fModVal)
            Me.AddPricingHistory("Glue Chip Glass", fModVal, iUnit, -1, -1, -1, "=", 62528, fLUVal, False)
        End If
    End Sub 'GeneratePriceMods_PB4_R62529 


    ''' <summary>
    ''' Prices "Pinhead Glass" from the "Transom Rect Pinhead" tables in the same way.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R62598(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fModVal As Single
        Dim fLUVal As Single


        If True Then
            fModVal = 0

            fModVal = fModVal + 999999
            fLUVal = fModVal
            winPMC.SetPriceModValue("Pinhead Glass", fModVal)
            ' The default is logged as 62597, and the band rule numbers jump to 62675 through
            ' 62678.
            Me.AddPricingHistory("Pinhead Glass", fModVal, iUnit, -1, -1, -1, "=", 62597, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then
            fModVal = winPMC.ContainingUnit.Width

            ' Uses the width taken on the line above as the lookup key, with the same "0" and zero
            ' arguments that every lookup in this class passes.
            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Pinhead Glass", fModVal)
            Me.AddPricingHistory("Pinhead Glass", fModVal, iUnit, -1, -1, -1, "=", 62675, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead H12", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Pinhead Glass", fModVal)
            Me.AddPricingHistory("Pinhead Glass", fModVal, iUnit, -1, -1, -1, "=", 62676, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead H20", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Pinhead Glass", fModVal)
            Me.AddPricingHistory("Pinhead Glass", fModVal, iUnit, -1, -1, -1, "=", 62677, fLUVal, False)
        End If

        ' The top band keeps the inclusive 36 bound, so the four bands together cover 6 through 36
        ' with no gaps.
        If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead H28", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Pinhead Glass", fModVal)
            Me.AddPricingHistory("Pinhead Glass", fModVal, iUnit, -1, -1, -1, "=", 62678, fLUVal, False)
        End If
    End Sub 'GeneratePriceMods_PB4_R62598 


    ''' <summary>
    ''' Prices "Sandblast Glass" from the "Transom Rect Sandblast" tables, which is the last of the
    ''' six routines in this part of the class.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R62516(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fModVal As Single
        Dim fLUVal As Single


        If True Then
            fModVal = 0

            fModVal = fModVal + 999999
            fLUVal = fModVal
            winPMC.SetPriceModValue("Sandblast Glass", fModVal)
            ' The default is logged as 62511 and the bands as 62512 through 62515.
            Me.AddPricingHistory("Sandblast Glass", fModVal, iUnit, -1, -1, -1, "=", 62511, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Sandblast Glass", fModVal)
            Me.AddPricingHistory("Sandblast Glass", fModVal, iUnit, -1, -1, -1, "=", 62512, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then
            fModVal = winPMC.ContainingUnit.Width

            ' For a height of 15, only this block matches, so the H12 Sandblast value at the
            ' unit's width follows the default in both the container and the history.
            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast H12", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Sandblast Glass", fModVal)
            Me.AddPricingHistory("Sandblast Glass", fModVal, iUnit, -1, -1, -1, "=", 62513, fLUVal, False)
        End If

        If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast H20", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Sandblast Glass", fModVal)
            Me.AddPricingHistory("Sandblast Glass", fModVal, iUnit, -1, -1, -1, "=", 62514, fLUVal, False)
        End If

        ' If this band matches, its value is the last one stored for "Sandblast Glass" in the
        ' routine; if not, the default from the first block is the last one stored.
        If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36 Then
            fModVal = winPMC.ContainingUnit.Width

            fModVal = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast H28", "0", fModVal, 0, CType(0, WeltaRia.Data.PricingReturnCodes), Me.m_iPriceBookID)
            fLUVal = fModVal
            winPMC.SetPriceModValue("Sandblast Glass", fModVal)
            Me.AddPricingHistory("Sandblast Glass", fModVal, iUnit, -1, -1, -1, "=", 62515, fLUVal, False)
        End If
    End Sub 'GeneratePriceMods_PB4_R62516 


#End Region 'Private Methods


End Class
