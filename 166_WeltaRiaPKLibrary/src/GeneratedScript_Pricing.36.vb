Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets each order-wide price mod in m_CommonPriceMods, then each per-unit mod in every unit's
    ''' container. Each amount is 3.8 times the mod's factor, rounded, stored back under the same
    ''' name and added to the pricing history. The order-wide mods are all set before any unit is
    ''' processed.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_S13(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos()() As GlassInfo_PB1)

        '---- Declare variables for Calculations and History
        Dim beforeTotal, total As Single
        ' These three are filled from element 0 of their arrays and reassigned per unit in the
        ' loop below.
        Dim oGrilleAppInfo As GrilleAppInfo_PB1 = Nothing
        Dim priceModContainer As PriceModContainer
        Dim windowInfo As WindowInfo_PB1 = Nothing
        Dim wsInfo As WindowSetInfo_PB1 = Nothing

        ' lWinInfos, lGaInfos and lWsInfos must each have at least one element. Otherwise the
        ' method throws here, before any price mod is set.
        windowInfo = lWinInfos(0)
        oGrilleAppInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)

        Dim bPABLocal As Boolean
        ' The flag is set to True immediately, so the order-wide block below always runs.
        bPABLocal = True

        '---- Common Logic

        If bPABLocal Then

            '---- Code from Price Book
            '**Variable Dimensions statement
            '**Variable Range Setting

            '----Ignores  in if statement: [1][this.Question("Custom Dimensions") = "Yes"]

            total = 0
            ' Every block uses the same fixed start amount. None of them reads dimensions, unit
            ' data or another mod, so reordering the blocks changes only the order of the history
            ' entries. total is a Single, so it holds the nearest Single to 3.8 rather than
            ' exactly 3.8.
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' The factor is looked up by the exact name string. The result is 3.8 times that
            ' factor, then rounded by the next statement. For example, a factor of 1.5 gives 5.7,
            ' which rounds to 6. A factor of 0 gives 0, and that zero is still stored and logged.
            total = total * m_CommonPriceMods.GetPriceModValue("Custom Height Astragal Or Post")
            ' ------ - Rounding statement for Price Mod Custom Height Astragal Or Post
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", total)

            ' beforeTotal was captured before the multiply, so history records the start amount
            ' 3.8 and the rounded result, never the unrounded product. The -1 in the third
            ' position is where the unit loop passes ix. The number before beforeTotal is
            ' different for every entry, so keep each one with its own name when moving or copying
            ' a block.
            AddPricingHistory("Custom Height Astragal Or Post", total, -1, -1, -1, -1, "x", 87643, beforeTotal, False)

            ' Resetting to 0 keeps each mod independent. Without it, the += would build on the
            ' previous mod's rounded result: 4 + 3.8 = 7.8 instead of 3.8.
            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' Example: a factor of 0.1 gives 0.38, which rounds to 0. Small factors can therefore
            ' store a zero amount.
            total = total * m_CommonPriceMods.GetPriceModValue("Exterior Frame Extension")
            ' ------ - Rounding statement for Price Mod Exterior Frame Extension
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", total)

            AddPricingHistory("Exterior Frame Extension", total, -1, -1, -1, -1, "x", 87644, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Frame Prep for Brick")
            ' ------ - Rounding statement for Price Mod Frame Prep for Brick
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Frame Prep for Brick", total)

            AddPricingHistory("Frame Prep for Brick", total, -1, -1, -1, -1, "x", 87645, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' Example: a factor of 3 gives 11.4 before rounding, which rounds to 11.
            total = total * m_CommonPriceMods.GetPriceModValue("Frame Thickness")
            ' ------ - Rounding statement for Price Mod Frame Thickness
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Frame Thickness", total)

            AddPricingHistory("Frame Thickness", total, -1, -1, -1, -1, "x", 87646, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Interior Capping")
            ' ------ - Rounding statement for Price Mod Interior Capping
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Interior Capping", total)

            AddPricingHistory("Interior Capping", total, -1, -1, -1, -1, "x", 87647, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Interior Frame Extension")
            ' ------ - Rounding statement for Price Mod Interior Frame Extension
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", total)

            AddPricingHistory("Interior Frame Extension", total, -1, -1, -1, -1, "x", 87648, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' Example: a factor of 1 gives 3.8, which rounds to 4, so even a unit factor changes
            ' the stored value.
            total = total * m_CommonPriceMods.GetPriceModValue("Mailbox")
            ' ------ - Rounding statement for Price Mod Mailbox
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Mailbox", total)

            AddPricingHistory("Mailbox", total, -1, -1, -1, -1, "x", 87649, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Mastergrain Frame")
            ' ------ - Rounding statement for Price Mod Mastergrain Frame
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Mastergrain Frame", total)

            AddPricingHistory("Mastergrain Frame", total, -1, -1, -1, -1, "x", 87650, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Multicolor Door Charge")
            ' ------ - Rounding statement for Price Mod Multicolor Door Charge
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Multicolor Door Charge", total)

            AddPricingHistory("Multicolor Door Charge", total, -1, -1, -1, -1, "x", 87651, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Nail Fin Price")
            ' ------ - Rounding statement for Price Mod Nail Fin Price
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Nail Fin Price", total)

            AddPricingHistory("Nail Fin Price", total, -1, -1, -1, -1, "x", 87652, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Outswing Charge")
            ' ------ - Rounding statement for Price Mod Outswing Charge
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Outswing Charge", total)

            AddPricingHistory("Outswing Charge", total, -1, -1, -1, -1, "x", 87653, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Outswing Sill Extension")
            ' ------ - Rounding statement for Price Mod Outswing Sill Extension
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Outswing Sill Extension", total)

            AddPricingHistory("Outswing Sill Extension", total, -1, -1, -1, -1, "x", 87654, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Brickmould")
            ' ------ - Rounding statement for Price Mod Paint - Brickmould
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", total)

            AddPricingHistory("Paint - Brickmould", total, -1, -1, -1, -1, "x", 87655, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Color Match")
            ' ------ - Rounding statement for Price Mod Paint - Color Match
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Color Match", total)

            AddPricingHistory("Paint - Color Match", total, -1, -1, -1, -1, "x", 87656, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Color Reproduction")
            ' ------ - Rounding statement for Price Mod Paint - Color Reproduction
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", total)

            AddPricingHistory("Paint - Color Reproduction", total, -1, -1, -1, -1, "x", 87657, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Door Stopper")
            ' ------ - Rounding statement for Price Mod Paint - Door Stopper
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Door Stopper", total)

            AddPricingHistory("Paint - Door Stopper", total, -1, -1, -1, -1, "x", 87658, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Exterior Capping")
            ' ------ - Rounding statement for Price Mod Paint - Exterior Capping
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", total)

            AddPricingHistory("Paint - Exterior Capping", total, -1, -1, -1, -1, "x", 87659, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Interior Capping")
            ' ------ - Rounding statement for Price Mod Paint - Interior Capping
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", total)

            AddPricingHistory("Paint - Interior Capping", total, -1, -1, -1, -1, "x", 87660, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Kick Panel")
            ' ------ - Rounding statement for Price Mod Paint - Kick Panel
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Kick Panel", total)

            AddPricingHistory("Paint - Kick Panel", total, -1, -1, -1, -1, "x", 87661, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Post")
            ' ------ - Rounding statement for Price Mod Paint - Post
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Post", total)

            AddPricingHistory("Paint - Post", total, -1, -1, -1, -1, "x", 87662, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Screen ")
            ' ------ - Rounding statement for Price Mod Paint - Screen 
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Screen ", total)

            AddPricingHistory("Paint - Screen ", total, -1, -1, -1, -1, "x", 87663, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' The comma is part of the key, and the three calls in this block must use the same
            ' full string.
            total = total * m_CommonPriceMods.GetPriceModValue("Paint - Slab, Glass Moulding and Sweep")
            ' ------ - Rounding statement for Price Mod Paint - Slab, Glass Moulding and Sweep
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep", total)

            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep", total, -1, -1, -1, -1, "x", 87664, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' This is an independent amount, not a total of the "Paint - …" mods before it. Each
            ' of those is computed and stored on its own.
            total = total * m_CommonPriceMods.GetPriceModValue("Paint Charge")
            ' ------ - Rounding statement for Price Mod Paint Charge
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Paint Charge", total)

            AddPricingHistory("Paint Charge", total, -1, -1, -1, -1, "x", 87665, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Prep for Door Closer or Panic Bar")
            ' ------ - Rounding statement for Price Mod Prep for Door Closer or Panic Bar
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", total)

            AddPricingHistory("Prep for Door Closer or Panic Bar", total, -1, -1, -1, -1, "x", 87666, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("PVC Exterior Capping")
            ' ------ - Rounding statement for Price Mod PVC Exterior Capping
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", total)

            AddPricingHistory("PVC Exterior Capping", total, -1, -1, -1, -1, "x", 87667, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("PVC Multipurpose Moulding")
            ' ------ - Rounding statement for Price Mod PVC Multipurpose Moulding
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("PVC Multipurpose Moulding", total)

            AddPricingHistory("PVC Multipurpose Moulding", total, -1, -1, -1, -1, "x", 87668, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Reproduction of Color Charge")
            ' ------ - Rounding statement for Price Mod Reproduction of Color Charge
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Reproduction of Color Charge", total)

            AddPricingHistory("Reproduction of Color Charge", total, -1, -1, -1, -1, "x", 87669, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Sill Extension")
            ' ------ - Rounding statement for Price Mod Sill Extension
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Sill Extension", total)

            AddPricingHistory("Sill Extension", total, -1, -1, -1, -1, "x", 87670, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Sill Finish")
            ' ------ - Rounding statement for Price Mod Sill Finish
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Sill Finish", total)

            AddPricingHistory("Sill Finish", total, -1, -1, -1, -1, "x", 87671, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            ' ------ - Rounding statement for Price Mod Sill Type Price
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", total)

            AddPricingHistory("Sill Type Price", total, -1, -1, -1, -1, "x", 87672, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Staining - Brickmould")
            ' ------ - Rounding statement for Price Mod Staining - Brickmould
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", total)

            AddPricingHistory("Staining - Brickmould", total, -1, -1, -1, -1, "x", 87673, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Staining - Frame")
            ' ------ - Rounding statement for Price Mod Staining - Frame
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", total)

            AddPricingHistory("Staining - Frame", total, -1, -1, -1, -1, "x", 87674, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Brickmould")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Brickmould
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Brickmould", total)

            AddPricingHistory("Woodgrain Staining - Brickmould", total, -1, -1, -1, -1, "x", 87675, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Door Stopper")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Door Stopper
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Door Stopper", total)

            AddPricingHistory("Woodgrain Staining - Door Stopper", total, -1, -1, -1, -1, "x", 87676, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Exterior Capping")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Exterior Capping
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Exterior Capping", total)

            AddPricingHistory("Woodgrain Staining - Exterior Capping", total, -1, -1, -1, -1, "x", 87677, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Interior Capping")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Interior Capping
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Interior Capping", total)

            AddPricingHistory("Woodgrain Staining - Interior Capping", total, -1, -1, -1, -1, "x", 87678, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Kick Panel")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Kick Panel
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Kick Panel", total)

            AddPricingHistory("Woodgrain Staining - Kick Panel", total, -1, -1, -1, -1, "x", 87679, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Post")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Post
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Post", total)

            AddPricingHistory("Woodgrain Staining - Post", total, -1, -1, -1, -1, "x", 87680, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Screen")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Screen
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Screen", total)

            AddPricingHistory("Woodgrain Staining - Screen", total, -1, -1, -1, -1, "x", 87681, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining - Slab, Glass Moulding, Sweep")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining - Slab, Glass Moulding, Sweep
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Slab, Glass Moulding, Sweep", total)

            AddPricingHistory("Woodgrain Staining - Slab, Glass Moulding, Sweep", total, -1, -1, -1, -1, "x", 87682, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' This is an independent 3.8 × factor amount. It is not the sum of the individual
            ' Woodgrain Staining mods set above it.
            total = total * m_CommonPriceMods.GetPriceModValue("Woodgrain Staining Charges")
            ' ------ - Rounding statement for Price Mod Woodgrain Staining Charges
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining Charges", total)

            AddPricingHistory("Woodgrain Staining Charges", total, -1, -1, -1, -1, "x", 87683, beforeTotal, False)

            total = 0
            total += 3.8

            '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
            '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Common_ from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Height from export since it has "LOADONLY" keyword 
            '**Ignores variable JXA87@Width from export since it has "LOADONLY" keyword 
            beforeTotal = total
            ' This is the last order-wide mod. Everything after the End If below is set per unit.
            total = total * m_CommonPriceMods.GetPriceModValue("Level 40 Security Package")
            ' ------ - Rounding statement for Price Mod Level 40 Security Package
            total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
            m_CommonPriceMods.SetPriceModValue("Level 40 Security Package", total)

            AddPricingHistory("Level 40 Security Package", total, -1, -1, -1, -1, "x", 87684, beforeTotal, False)

        End If

        ' Units are counted from m_Common.Windows, and the same zero-based ix indexes
        ' m_lUnitPriceMods, lWinInfos and lGaInfos. All three must have at least
        ' m_Common.Windows.Count entries. With no windows the loop body never runs, and only the
        ' order-wide mods are set.
        For ix As Int32 = 0 To m_Common.Windows.Count - 1
            ' Every Get and Set in this iteration goes through this unit's own container, so one
            ' unit's amounts never land in another unit's container.
            priceModContainer = m_lUnitPriceMods(ix)
            windowInfo = lWinInfos(ix)
            oGrilleAppInfo = lGaInfos(ix)
            ' wsInfo is resolved by membership, not by position: unit ix need not belong to the
            ' set at index ix.
            For pix As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                ' The loop bound is m_lWindowsetPriceMods.Count, but the array read is lWsInfos,
                ' so lWsInfos needs at least that many entries or this line throws. Each entry's
                ' windowSet must also be set. When a window belongs to more than one set, the
                ' lowest index wins because the loop exits on the first match.
                If lWsInfos(pix).windowSet.Windows.Contains(windowInfo.oWindow) Then
                    wsInfo = lWsInfos(pix)
                    Exit For
                End If
            Next
            ' This is reset to True for every unit, so the per-unit block runs once for each
            ' window.
            bPABLocal = True

            '---- Common Logic

            If bPABLocal Then

                '---- Code from Price Book
                '**Variable Dimensions statement
                '**Variable Range Setting

                '----Ignores  in if statement: [7][wsInfo.Width >= 48][windowInfo.Height > 80][(windowInfo.Height >= 80 OR windowInfo.Height <= 108)][(UCase(mid(AppDet,2,2)) = "SL") AND (UCase(mid(AppDet,2,2)) = "WH")][(UCase(oWindowItrName("Frame")) = "FRNL" OR UCase(oWindowItrName("Frame")) = "FRNR")][Not(m_Common.Windows("W"& ix+1&"@Stack_Position").value = "" AND 2 = 2 )]

                total = 0
                ' Each unit starts from the same 3.8 as the order-wide mods. Two units with the
                ' same factor therefore get the same amount.
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' The factor comes from this unit's container, not from m_CommonPriceMods. A name
                ' that exists only in the order-wide container is looked up here in the unit
                ' container.
                total = total * priceModContainer.GetPriceModValue("42in Slab Charge")
                ' ------ - Rounding statement for Price Mod 42in Slab Charge
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("42in Slab Charge", total)

                ' ix is passed in the slot where the order-wide entries pass -1, so the first unit
                ' is logged as 0, not 1.
                AddPricingHistory("42in Slab Charge", total, ix, -1, -1, -1, "x", 87686, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' As with the order-wide mods, the result depends only on this unit's factor for
                ' this name.
                total = total * priceModContainer.GetPriceModValue("Aluminum Glass Moulding")
                ' ------ - Rounding statement for Price Mod Aluminum Glass Moulding
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Aluminum Glass Moulding", total)

                AddPricingHistory("Aluminum Glass Moulding", total, ix, -1, -1, -1, "x", 87687, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Anti-Warp Reinforcing")
                ' ------ - Rounding statement for Price Mod Anti-Warp Reinforcing
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Anti-Warp Reinforcing", total)

                AddPricingHistory("Anti-Warp Reinforcing", total, ix, -1, -1, -1, "x", 87688, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Base Jamb Depth")
                ' ------ - Rounding statement for Price Mod Base Jamb Depth
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Base Jamb Depth", total)

                AddPricingHistory("Base Jamb Depth", total, ix, -1, -1, -1, "x", 87689, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' Despite the name, this is computed like every other mod: 3.8 times the factor,
                ' rounded. No line here adds the other mods to it.
                total = total * priceModContainer.GetPriceModValue("Base Price")
                ' ------ - Rounding statement for Price Mod Base Price
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Base Price", total)

                AddPricingHistory("Base Price", total, ix, -1, -1, -1, "x", 87690, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Base Price:Base price 15 pct off")
                ' ------ - Rounding statement for Price Mod Base Price:Base price 15 pct off
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Base Price:Base price 15 pct off", total)

                ' This is the only history call in the method that passes True as the last
                ' argument; every other call passes False. The name contains a colon, and the
                ' whole string must stay the same in the Get, Set and history calls.
                AddPricingHistory("Base Price:Base price 15 pct off", total, ix, -1, -1, -1, "x", 87691, beforeTotal, True)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' A discount is still 3.8 times a factor. The stored amount can only be negative
                ' if the factor is, and a factor of 0 stores 0.
                total = total * priceModContainer.GetPriceModValue("Capping Clip Discount")
                ' ------ - Rounding statement for Price Mod Capping Clip Discount
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Capping Clip Discount", total)

                AddPricingHistory("Capping Clip Discount", total, ix, -1, -1, -1, "x", 87692, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Commodity Discount")
                ' ------ - Rounding statement for Price Mod Commodity Discount
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Commodity Discount", total)

                AddPricingHistory("Commodity Discount", total, ix, -1, -1, -1, "x", 87693, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Contemporary Glass Moulding")
                ' ------ - Rounding statement for Price Mod Contemporary Glass Moulding
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Contemporary Glass Moulding", total)

                AddPricingHistory("Contemporary Glass Moulding", total, ix, -1, -1, -1, "x", 87694, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Contour Glass Moulding")
                ' ------ - Rounding statement for Price Mod Contour Glass Moulding
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Contour Glass Moulding", total)

                AddPricingHistory("Contour Glass Moulding", total, ix, -1, -1, -1, "x", 87695, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Custom Boring")
                ' ------ - Rounding statement for Price Mod Custom Boring
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Custom Boring", total)

                AddPricingHistory("Custom Boring", total, ix, -1, -1, -1, "x", 87696, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Custom Brickmould Size")
                ' ------ - Rounding statement for Price Mod Custom Brickmould Size
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Custom Brickmould Size", total)

                AddPricingHistory("Custom Brickmould Size", total, ix, -1, -1, -1, "x", 87697, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' Example: a factor of 2 gives 7.6, which rounds to 8, and 8 is what this unit's
                ' container holds afterwards.
                total = total * priceModContainer.GetPriceModValue("Custom Door Height")
                ' ------ - Rounding statement for Price Mod Custom Door Height
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Custom Door Height", total)

                AddPricingHistory("Custom Door Height", total, ix, -1, -1, -1, "x", 87698, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Custom Height Screen")
                ' ------ - Rounding statement for Price Mod Custom Height Screen
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Custom Height Screen", total)

                AddPricingHistory("Custom Height Screen", total, ix, -1, -1, -1, "x", 87699, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Custom Slab Width")
                ' ------ - Rounding statement for Price Mod Custom Slab Width
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Custom Slab Width", total)

                AddPricingHistory("Custom Slab Width", total, ix, -1, -1, -1, "x", 87700, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                total = total * priceModContainer.GetPriceModValue("Custom Template")
                ' ------ - Rounding statement for Price Mod Custom Template
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Custom Template", total)

                AddPricingHistory("Custom Template", total, ix, -1, -1, -1, "x", 87701, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' A factor of 0 here stores 0 for this unit and still writes a history entry.
                total = total * priceModContainer.GetPriceModValue("Cut Out No Glass")
                ' ------ - Rounding statement for Price Mod Cut Out No Glass
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Cut Out No Glass", total)

                AddPricingHistory("Cut Out No Glass", total, ix, -1, -1, -1, "x", 87702, beforeTotal, False)

                total = 0
                total += 3.8

                '**Ignores variable MinHeight from export since it has "LOADONLY" keyword 
                '**Ignores variable MinWidth from export since it has "LOADONLY" keyword 
                beforeTotal = total
                ' This is the last per-unit mod. After it the loop moves to the next window with a
                ' fresh lookup of wsInfo.
                total = total * priceModContainer.GetPriceModValue("Deadbolt Boring")
                ' ------ - Rounding statement for Price Mod Deadbolt Boring
                total = Round(total, 1, RoundingDirections.Nearest) 'Round to the nearest(1.0)
                priceModContainer.SetPriceModValue("Deadbolt Boring", total)

                AddPricingHistory("Deadbolt Boring", total, ix, -1, -1, -1, "x", 87703, beforeTotal, False)

            End If
        Next
    End Sub

End Class
