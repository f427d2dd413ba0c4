Option Strict Off
Option Explicit On


Partial Public Class GeneratedScript_Pricing : Inherits WeltaRia.PKLibrary.NonCS_Pricing
#Region "Generated VSA Methods"
    ''' <summary>
    ''' Sets Prime LowE Glass from a width-based table. The condition is always true, so it charges
    ''' every unit it is called for.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90428(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' winpmc and winPMC name the same parameter because Visual Basic identifiers ignore case.
        Dim dPriceModsum As Single
        Dim dFactor As Single
        If True Then

REM Vinyl Prime LowE Glass Options 4949plus

REM lookup key="GlassWidthCalculated" value=#winpmc.ContainingUnit#,lookuptable="2023 PVC WS Glass Option Prime LowE",  rowkey="0" 

REM Price modifier code 

REM Price modifier text begin

REM  'Multiply by the price added to get the final price

REM Price modifier text end
            dPriceModsum = CalculateOtherPricingVariable(winpmc.ContainingUnit, Nothing, DimensionSets.ActualDimension, RoundingDirections.CLOSEST, 0.01, RoundingDirections.CLOSEST, 0.01, "GlassWidthCalculated")
            ' Looks up the rounded glass width in row "0" of the named table for the current price
            ' book. A width not covered by the table gets whatever the lookup returns for a miss.
            dPriceModsum = DataAccess.LookupPricingDim("2023 PVC WS Glass Option Prime LowE", "0", dPriceModsum, 0, 0, m_iPriceBookID)

REM Set the PriceMod value

REM Price Modifier code
            dFactor = dPriceModsum
            ' This replaces the key with the table value. If a multiplier method has already run
            ' on this key, its result is lost.
            winpmc.SetPriceModValue("Prime LowE Glass", dPriceModsum)
            AddPricingHistory("Prime LowE Glass", dPriceModsum, iUnit, , , , "=", 90429, dFactor)
        End If
    End Sub
    ''' <summary>
    ''' Sets LowE-Plus Glass from a width-based table. It runs unconditionally, like the Prime LowE
    ''' method.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R89045(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModsum As Single
        Dim dFactor As Single
        If True Then

REM Vinyl LowE-Plus Glass Options 6363plus

REM lookup key="GlassWidthCalculated" value=#winpmc.ContainingUnit#,lookuptable="2023 PVC WS Glass Option TT LowEPlus AllSizes",  rowkey="0" 

REM Price modifier code 

REM Price modifier text begin

REM  'Multiply by the price added to get the final price

REM Price modifier text end
            dPriceModsum = CalculateOtherPricingVariable(winpmc.ContainingUnit, Nothing, DimensionSets.ActualDimension, RoundingDirections.CLOSEST, 0.01, RoundingDirections.CLOSEST, 0.01, "GlassWidthCalculated")
            ' The table name has to match the price book table exactly, including the year prefix,
            ' or the lookup misses.
            dPriceModsum = DataAccess.LookupPricingDim("2023 PVC WS Glass Option TT LowEPlus AllSizes", "0", dPriceModsum, 0, 0, m_iPriceBookID)

REM Set the PriceMod value


REM Price Modifier code
            dFactor = dPriceModsum
            winpmc.SetPriceModValue("LowE-Plus Glass", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass", dPriceModsum, iUnit, , , , "=", 89047, dFactor)
        End If
    End Sub
    ''' <summary>
    ''' Multiplies each listed glass upcharge already held in the container by 2. It compounds:
    ''' running it twice on one unit gives four times the base, and running the 2x and the 3x
    ''' methods together gives six times, so at most one multiplier method may run per unit.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R88769(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModsum As Single
        Dim dFactor As Single
        If True Then

REM Vinyl Multiline Upcharges-- 2x

REM Price modifier code 

REM Price modifier text begin

REM  'Start with 0.00 add 2 multiply along

REM Price modifier text end

REM Also need to process the code on the 1 set behind a price modifier value.
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            ' The factor multiplies whatever this key holds at the moment the line runs, so the
            ' step that sets the base amount has to run before this method. Any key set with "="
            ' after this method replaces the multiplied amount. With a stored 25 and factor 2 the
            ' product is 50 before rounding.
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Low E Argon Glass")
            ' The product is computed in Single precision and only rounded here. A stored zero
            ' stays zero after any factor.
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Low E Argon Glass", dPriceModsum)
            AddPricingHistory("Low E Argon Glass", dPriceModsum, iUnit, , , , "x", 88766, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            ' Each block reads and writes only its own key, so the blocks are independent and
            ' their order within the method does not change the result.
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass - Stock")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass - Stock", dPriceModsum, iUnit, , , , "x", 89031, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass - Non-Stock")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModsum, iUnit, , , , "x", 89032, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Grey Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Grey Glass", dPriceModsum)
            AddPricingHistory("Grey Glass", dPriceModsum, iUnit, , , , "x", 88772, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Bronze Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Bronze Glass", dPriceModsum)
            AddPricingHistory("Bronze Glass", dPriceModsum, iUnit, , , , "x", 88773, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            ' V-Groove Glass is also set with "=" by the width lookups in the casement,
            ' double-hung and quad-slider branch, so those lookups must run before this
            ' multiplier.
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("V-Groove Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("V-Groove Glass", dPriceModsum)
            AddPricingHistory("V-Groove Glass", dPriceModsum, iUnit, , , , "x", 88774, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Triple Thermo")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Triple Thermo", dPriceModsum)
            AddPricingHistory("Triple Thermo", dPriceModsum, iUnit, , , , "x", 88775, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Internal Blinds")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Internal Blinds", dPriceModsum)
            AddPricingHistory("Internal Blinds", dPriceModsum, iUnit, , , , "x", 88802, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Laminated Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Laminated Glass", dPriceModsum)
            AddPricingHistory("Laminated Glass", dPriceModsum, iUnit, , , , "x", 90100, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            ' Prime LowE Glass is set with "=" by its width lookup. That lookup must have run
            ' already, or this multiplies an older value and the lookup then replaces it.
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Prime LowE Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Prime LowE Glass", dPriceModsum)
            AddPricingHistory("Prime LowE Glass", dPriceModsum, iUnit, , , , "x", 90439, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 2

REM Set the PriceMod value
            dFactor = dPriceModsum
            ' LowE-Plus Glass is set with "=" by its own width lookup, so the same ordering rule
            ' applies.
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass", dPriceModsum, iUnit, , , , "x", 90458, dFactor)
        End If
    End Sub
    ''' <summary>
    ''' Same as the 2x method with a factor of 3. Stock and Non-Stock are listed in the other order,
    ''' which has no effect because each block touches one key.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R88770(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModsum As Single
        Dim dFactor As Single
        If True Then

REM Vinyl Multiline Upcharges-- 3x

REM Price modifier code 

REM Price modifier text begin

REM  'Start with 0.00 add 3 multiply along

REM Price modifier text end

REM Also need to process the code on the 1 set behind a price modifier value.
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Low E Argon Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Low E Argon Glass", dPriceModsum)
            AddPricingHistory("Low E Argon Glass", dPriceModsum, iUnit, , , , "x", 88767, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass - Non-Stock")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModsum, iUnit, , , , "x", 89033, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass - Stock")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass - Stock", dPriceModsum, iUnit, , , , "x", 89034, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Grey Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Grey Glass", dPriceModsum)
            AddPricingHistory("Grey Glass", dPriceModsum, iUnit, , , , "x", 88778, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Bronze Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Bronze Glass", dPriceModsum)
            AddPricingHistory("Bronze Glass", dPriceModsum, iUnit, , , , "x", 88779, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Triple Thermo")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Triple Thermo", dPriceModsum)
            AddPricingHistory("Triple Thermo", dPriceModsum, iUnit, , , , "x", 88780, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("V-Groove Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("V-Groove Glass", dPriceModsum)
            AddPricingHistory("V-Groove Glass", dPriceModsum, iUnit, , , , "x", 88793, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Internal Blinds")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Internal Blinds", dPriceModsum)
            AddPricingHistory("Internal Blinds", dPriceModsum, iUnit, , , , "x", 88803, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Laminated Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Laminated Glass", dPriceModsum)
            AddPricingHistory("Laminated Glass", dPriceModsum, iUnit, , , , "x", 90101, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Prime LowE Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Prime LowE Glass", dPriceModsum)
            AddPricingHistory("Prime LowE Glass", dPriceModsum, iUnit, , , , "x", 90440, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 3

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass", dPriceModsum, iUnit, , , , "x", 90459, dFactor)
        End If
    End Sub
    ''' <summary>
    ''' Same as the 2x method with a factor of 4. The compounding rule applies: this method must not
    ''' run on a unit that already went through the 2x or 3x method.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R88771(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModsum As Single
        Dim dFactor As Single
        If True Then

REM Vinyl Multiline Upcharges-- 4x

REM Price modifier code 

REM Price modifier text begin

REM  'Start with 0.00 add 4 multiply along

REM Price modifier text end

REM Also need to process the code on the 1 set behind a price modifier value.
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Low E Argon Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Low E Argon Glass", dPriceModsum)
            AddPricingHistory("Low E Argon Glass", dPriceModsum, iUnit, , , , "x", 88768, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass - Non-Stock")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModsum, iUnit, , , , "x", 89035, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass - Stock")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass - Stock", dPriceModsum, iUnit, , , , "x", 89036, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Grey Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Grey Glass", dPriceModsum)
            AddPricingHistory("Grey Glass", dPriceModsum, iUnit, , , , "x", 88781, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Bronze Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Bronze Glass", dPriceModsum)
            AddPricingHistory("Bronze Glass", dPriceModsum, iUnit, , , , "x", 88782, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Triple Thermo")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Triple Thermo", dPriceModsum)
            AddPricingHistory("Triple Thermo", dPriceModsum, iUnit, , , , "x", 88783, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("V-Groove Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("V-Groove Glass", dPriceModsum)
            AddPricingHistory("V-Groove Glass", dPriceModsum, iUnit, , , , "x", 88792, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Internal Blinds")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Internal Blinds", dPriceModsum)
            AddPricingHistory("Internal Blinds", dPriceModsum, iUnit, , , , "x", 88804, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Laminated Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Laminated Glass", dPriceModsum)
            AddPricingHistory("Laminated Glass", dPriceModsum, iUnit, , , , "x", 90102, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("Prime LowE Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("Prime LowE Glass", dPriceModsum)
            AddPricingHistory("Prime LowE Glass", dPriceModsum, iUnit, , , , "x", 90441, dFactor)

REM --------------
            dPriceModsum = 0
            dPriceModsum = dPriceModsum + 4

REM Set the PriceMod value
            dFactor = dPriceModsum
            dPriceModsum = dPriceModsum * winpmc.GetPriceModValue("LowE-Plus Glass")
            dPriceModsum = Round(dPriceModsum, 1, RoundingDirections.CLOSEST)
            winpmc.SetPriceModValue("LowE-Plus Glass", dPriceModsum)
            AddPricingHistory("LowE-Plus Glass", dPriceModsum, iUnit, , , , "x", 90460, dFactor)
        End If
    End Sub
    ''' <summary>
    ''' Hardware pricing. The series branch runs first, then fixed lock charges, then exactly one of
    ''' the two handle branches.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62973(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModsum As Single
        Dim dFactor As Single
        ' Series 5 and series 6 each get their own hardware rules. Other series get neither and go
        ' straight to the lock charges.
        If (winProps.iSeriesID = 5) Then
            GeneratePriceMods_PB7_R63015(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

REM Slider Renaissance Hardware 2023

        If (winProps.iSeriesID = 6) Then
            GeneratePriceMods_PB7_R64938(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A charge applies only when both questions are visible, so an answer left on a hidden
        ' question adds nothing. Each lock and keylock combination writes a different key. Regular
        ' backplate without a keylock writes nothing here.
        If (winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso (winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption)) Then

REM Keylock price with regular backplate

REM Price modifier code 
            dPriceModsum = 0
            ' A fixed 81 added to a zero start, so the stored Keylock value is 81 whatever it held
            ' before.
            dPriceModsum = dPriceModsum + 81

REM Set the PriceMod value
            dFactor = dPriceModsum
            winpmc.SetPriceModValue("Keylock", dPriceModsum)
            AddPricingHistory("Keylock", dPriceModsum, iUnit, , , , "=", 63372, dFactor)

REM --------------
        End If

REM D backplates

        If (winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso (winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption)) Then

REM Price modifier code 
            dPriceModsum = 0
            ' A fixed 39 for a D backplate without a keylock.
            dPriceModsum = dPriceModsum + 39

REM Set the PriceMod value
            dFactor = dPriceModsum
            winpmc.SetPriceModValue("D No Keylock", dPriceModsum)
            AddPricingHistory("D No Keylock", dPriceModsum, iUnit, , , , "=", 63373, dFactor)

REM --------------
        End If
        If (winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso (winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption)) Then

REM Price modifier code 
            dPriceModsum = 0
            ' A fixed 120 for a D backplate with a keylock.
            dPriceModsum = dPriceModsum + 120

REM Set the PriceMod value
            dFactor = dPriceModsum
            winpmc.SetPriceModValue("D With Keylock", dPriceModsum)
            AddPricingHistory("D With Keylock", dPriceModsum, iUnit, , , , "=", 63374, dFactor)
        End If

REM Push or slider add a charge for handles for 2023

        If (wsProps.iWSPType = ProductTypes.PT_SLIDER) Then

REM Set the PriceMod value
            GeneratePriceMods_PB7_R62997(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' In Visual Basic, Not binds more loosely than =, so this reads as not (type = slider). It
        ' is the exact complement of the previous test, so exactly one handle branch runs.
        If (Not wsProps.iWSPType = ProductTypes.PT_SLIDER) Then

REM Set the PriceMod value
            GeneratePriceMods_PB7_R62998(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Series 5 split on winProps.iPType, the window's own type, not the window set's type used for
    ''' the handle charge. The two tests are complements, so exactly one branch runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63015(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (Not winProps.iPType = ProductTypes.PT_SLIDER) Then

REM Set the PriceMod value with no subvariables
            GeneratePriceMods_PB7_R62945(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.PT_SLIDER) Then

REM Set the PriceMod value with no subvariables
            GeneratePriceMods_PB7_R62946(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Non-slider series 5 pricing. The product type picks both the hardware branch and the
    ''' V-Groove table, and a type outside the three listed gets neither.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62945(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModsum As Single
        Dim dFactor As Single
        If (winProps.iPType = ProductTypes.PT_CASEMENT) Then

REM Set the PriceMod value with no subvariables
            GeneratePriceMods_PB7_R63146(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.PT_DOUBLEHUNG) Then

REM Set the PriceMod value with no subvariables
            GeneratePriceMods_PB7_R63147(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.PT_QUADSLIDER) Then

REM Set the PriceMod value with no subvariables
            GeneratePriceMods_PB7_R64390(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

REM renaissance surcharge

        If (Not winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) Then

REM Set the PriceMod value
            GeneratePriceMods_PB7_R84671(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The casement uses the "dbl" table, double-hung the "Tripl" table and quad slider the
        ' "Quad" table. The glass answer must match the literal text exactly.
        If (winProps.iPType = ProductTypes.PT_CASEMENT AndAlso winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Then

REM Price modifier code 
            dPriceModsum = winpmc.ContainingUnit.Width
            dPriceModsum = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove dbl", "0", dPriceModsum, 0, 0, m_iPriceBookID)

REM Set the PriceMod value
            dFactor = dPriceModsum
            ' Written with "=", so if a multiplier method has already run on V-Groove Glass for
            ' this unit, its result is replaced.
            winpmc.SetPriceModValue("V-Groove Glass", dPriceModsum)
            AddPricingHistory("V-Groove Glass", dPriceModsum, iUnit, , , , "=", 63316, dFactor)

REM --------------
        End If
        If (winProps.iPType = ProductTypes.PT_DOUBLEHUNG AndAlso winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Then

REM Price modifier code 
            dPriceModsum = winpmc.ContainingUnit.Width
            dPriceModsum = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Tripl", "0", dPriceModsum, 0, 0, m_iPriceBookID)

REM Set the PriceMod value
            dFactor = dPriceModsum
            winpmc.SetPriceModValue("V-Groove Glass", dPriceModsum)
            AddPricingHistory("V-Groove Glass", dPriceModsum, iUnit, , , , "=", 65085, dFactor)

REM --------------
        End If
        If (winProps.iPType = ProductTypes.PT_QUADSLIDER AndAlso winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Then

REM Price modifier code 
            dPriceModsum = winpmc.ContainingUnit.Width
            dPriceModsum = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Quad", "0", dPriceModsum, 0, 0, m_iPriceBookID)

REM Set the PriceMod value
            dFactor = dPriceModsum
            winpmc.SetPriceModValue("V-Groove Glass", dPriceModsum)
            AddPricingHistory("V-Groove Glass", dPriceModsum, iUnit, , , , "=", 65086, dFactor)

REM --------------
        End If
    End Sub
#End Region

End Class
