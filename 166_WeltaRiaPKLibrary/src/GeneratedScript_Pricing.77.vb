' Prices transom glass options for one window unit. Each of the six routines writes one named
' price mod into the window's PriceModContainer and logs every write with AddPricingHistory. Each
' routine first stores 999999 unconditionally, then tests the window's frame height against four
' bands that do not overlap. When a band matches, it looks up a price keyed by the containing
' unit's width and m_iPriceBookID and calls SetPriceModValue again under the same name. The
' routines write different mod names and share only the container, DataAccess and m_iPriceBookID,
' but inside each routine the unconditional write must come before the band checks.
Option Strict Off
Option Explicit On

Imports WeltaRia.Data
Imports WeltaRia
Imports WeltaRia.ProductModel
Imports WeltaRia.ProjectModel

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Window/Graders/Grille Pricing"

    ' Glass Mod
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62600(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' dPMValue holds the value being written. It is a Single, so it keeps about seven
        ' significant digits; 999999 is below 2^24 and is stored exactly.
        Dim dPMValue As Single
        ' dLastPMValue is copied from dPMValue just before each history call, so in this routine
        ' the two values handed to AddPricingHistory are always equal.
        Dim dLastPMValue As Single

        ' If True makes this block unconditional, so the Pinhead mod gets a value on every call.
        ' It must stay first so that a band lookup, when one runs, is the later SetPriceModValue
        ' call for this name.
        If True Then
            ' Add Price Mod for "Pinhead Glass"
            dPMValue = 0

            ' dPMValue was reset to 0 just above, so the sum here is exactly 999999.
            dPMValue = dPMValue + 999999

            dLastPMValue = dPMValue
            ' This first write happens even when a band below matches; in that case the name is
            ' set twice in one call, default first and looked-up price second.
            winPMC.SetPriceModValue("Pinhead Glass", dPMValue)
            ' The history entry records the name, the value, the unit index and the "=" marker.
            ' The integer literal differs from every other history call in this file, so each
            ' entry can be traced to one branch.
            AddPricingHistory("Pinhead Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62599, dLastPMValue)
        End If
        ' The bands are [6,12), [12,20), [20,28) and [28,36], and none overlap. At most one lookup
        ' runs per call; for example, a height of 14.0 uses only the H12 table.
        If (winProps.DV8_FrameHeightValue >= 6.0# AndAlso winProps.DV8_FrameHeightValue < 12.0#) Then
            ' Add Price Mod for "Pinhead Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The width loaded into dPMValue is passed in as the dimension, and the table
                ' result replaces it. For example, a height of 8.0 and a width of 30 send 30 to
                ' the base Pinhead table under the current price book, and whatever comes back
                ' becomes the Pinhead price.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Pinhead Wood", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Pinhead Glass", dPMValue)
            ' The value is logged only after SetPriceModValue, so the history matches what the
            ' container was last given for this branch.
            AddPricingHistory("Pinhead Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62671, dLastPMValue)
        End If
        ' The boundaries are half-open. A height of exactly 12.0 fails the earlier test (< 12.0)
        ' and lands here, in the H12 table, not the base table.
        If (winProps.DV8_FrameHeightValue >= 12.0# AndAlso winProps.DV8_FrameHeightValue < 20.0#) Then
            ' Add Price Mod for "Pinhead Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The width is reloaded from ContainingUnit in each band, so no earlier value of
                ' dPMValue leaks into this lookup.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H12", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Pinhead Glass", dPMValue)
            AddPricingHistory("Pinhead Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62672, dLastPMValue)
        End If
        ' A height of exactly 20.0 fails the H12 test and uses the H20 table here.
        If (winProps.DV8_FrameHeightValue >= 20.0# AndAlso winProps.DV8_FrameHeightValue < 28.0#) Then
            ' Add Price Mod for "Pinhead Glass"
            dPMValue = winPMC.ContainingUnit.Width
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H20", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Pinhead Glass", dPMValue)
            AddPricingHistory("Pinhead Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62673, dLastPMValue)
        End If
        ' This band includes 36.0. Only heights below 6.0 or above 36.0 leave the 999999
        ' placeholder as the Pinhead price.
        If (winProps.DV8_FrameHeightValue >= 28.0# AndAlso winProps.DV8_FrameHeightValue <= 36.0#) Then
            ' Add Price Mod for "Pinhead Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' For example, a height of 36.0 still reaches this H28 lookup, while 36.1 skips it
                ' and leaves the 999999 write as the only one made for Pinhead.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H28", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Pinhead Glass", dPMValue)
            AddPricingHistory("Pinhead Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62674, dLastPMValue)
        End If
    End Sub

    ' Glass Mod
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62509(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow as the Pinhead routine, for the "Sandblast Glass" mod with the Transom Rect
        ' Sandblast Wood tables. Only the mod name, table names and history integers differ.
        Dim dPMValue As Single
        Dim dLastPMValue As Single

        ' This block runs on every call, so Sandblast is written once even for a height outside
        ' all bands. It must precede the band blocks.
        If True Then
            ' Add Price Mod for "Sandblast Glass"
            dPMValue = 0

            dPMValue = dPMValue + 999999

            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Sandblast Glass", dPMValue)
            ' Every call logs this default, so the history for a matched height shows two
            ' Sandblast entries: 999999 first, then the looked-up price.
            AddPricingHistory("Sandblast Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62510, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 6.0# AndAlso winProps.DV8_FrameHeightValue < 12.0#) Then
            ' Add Price Mod for "Sandblast Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The unit width is the lookup dimension. At a height of 10.0, the base Sandblast
                ' table is used with that width.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Sandblast Wood", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Sandblast Glass", dPMValue)
            AddPricingHistory("Sandblast Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62505, dLastPMValue)
        End If
        ' Exactly 12.0 lands here because the base band excludes its upper bound.
        If (winProps.DV8_FrameHeightValue >= 12.0# AndAlso winProps.DV8_FrameHeightValue < 20.0#) Then
            ' Add Price Mod for "Sandblast Glass"
            dPMValue = winPMC.ContainingUnit.Width
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H12", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Sandblast Glass", dPMValue)
            AddPricingHistory("Sandblast Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62506, dLastPMValue)
        End If
        ' Exactly 20.0 lands here. At most one of the four band blocks can run, so the Sandblast
        ' mod is written at most twice per call.
        If (winProps.DV8_FrameHeightValue >= 20.0# AndAlso winProps.DV8_FrameHeightValue < 28.0#) Then
            ' Add Price Mod for "Sandblast Glass"
            dPMValue = winPMC.ContainingUnit.Width
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H20", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Sandblast Glass", dPMValue)
            AddPricingHistory("Sandblast Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62507, dLastPMValue)
        End If
        ' This band includes 36.0, as in the Pinhead rule. Only heights below 6.0 or above 36.0
        ' leave the Sandblast placeholder in place.
        If (winProps.DV8_FrameHeightValue >= 28.0# AndAlso winProps.DV8_FrameHeightValue <= 36.0#) Then
            ' Add Price Mod for "Sandblast Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The H28 table serves heights from 28.0 through 36.0 inclusive.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H28", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Sandblast Glass", dPMValue)
            AddPricingHistory("Sandblast Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62508, dLastPMValue)
        End If
    End Sub

    ' Glass Mod
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62498(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow for the "Low E Argon Glass" mod. Its tables are named Transom Rect Wood LowE,
        ' with the height suffix after LowE.
        Dim dPMValue As Single
        Dim dLastPMValue As Single

        ' This unconditional write gives Low E Argon a value even when no band matches the frame
        ' height.
        If True Then
            ' Add Price Mod for "Low E Argon Glass"
            dPMValue = 0

            dPMValue = dPMValue + 999999

            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPMValue)
            ' The default is logged before any band is tested, so it appears in history on every
            ' call.
            AddPricingHistory("Low E Argon Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62502, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 6.0# AndAlso winProps.DV8_FrameHeightValue < 12.0#) Then
            ' Add Price Mod for "Low E Argon Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The containing unit's width is the dimension for the base LowE table, used for
                ' heights from 6.0 up to but not including 12.0.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Wood LowE", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPMValue)
            AddPricingHistory("Low E Argon Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62501, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 12.0# AndAlso winProps.DV8_FrameHeightValue < 20.0#) Then
            ' Add Price Mod for "Low E Argon Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' A height of 12.0 through just under 20.0 uses the H12 LowE table. For example, a
                ' height of 15.5 picks this table and no other.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Wood LowE H12", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPMValue)
            AddPricingHistory("Low E Argon Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62500, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 20.0# AndAlso winProps.DV8_FrameHeightValue < 28.0#) Then
            ' Add Price Mod for "Low E Argon Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Exactly 20.0 moves to the H20 table, since the H12 band stops below 20.0.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Wood LowE H20", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPMValue)
            AddPricingHistory("Low E Argon Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62499, dLastPMValue)
        End If
        ' This last band includes 36.0, like the Pinhead and Sandblast rules. Heights below 6.0
        ' or above 36.0 still keep the placeholder.
        If (winProps.DV8_FrameHeightValue >= 28.0# AndAlso winProps.DV8_FrameHeightValue <= 36.0#) Then
            ' Add Price Mod for "Low E Argon Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' A height of 28.0 uses H28 rather than H20, because the H20 band excludes 28.0.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Wood LowE H28", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPMValue)
            AddPricingHistory("Low E Argon Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62497, dLastPMValue)
        End If
    End Sub

    ' Glass Mod
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62535(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow for the "Grey Glass" mod, using the Transom Rect Bronze Grey Wood tables.
        Dim dPMValue As Single
        Dim dLastPMValue As Single

        ' The unconditional default comes first so a matched band's lookup is the later Grey
        ' write.
        If True Then
            ' Add Price Mod for "Grey Glass"
            dPMValue = 0

            dPMValue = dPMValue + 999999

            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Grey Glass", dPMValue)
            AddPricingHistory("Grey Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62530, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 6.0# AndAlso winProps.DV8_FrameHeightValue < 12.0#) Then
            ' Add Price Mod for "Grey Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Grey reads the same Bronze Grey Wood tables as the Bronze routine. For the same
                ' width and height band, the two mods get their price from the same table.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Grey Glass", dPMValue)
            AddPricingHistory("Grey Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62531, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 12.0# AndAlso winProps.DV8_FrameHeightValue < 20.0#) Then
            ' Add Price Mod for "Grey Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Heights from 12.0 to just under 20.0 use the H12 Bronze Grey table with the unit
                ' width as the dimension.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H12", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Grey Glass", dPMValue)
            AddPricingHistory("Grey Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62542, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 20.0# AndAlso winProps.DV8_FrameHeightValue < 28.0#) Then
            ' Add Price Mod for "Grey Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Exactly 20.0 lands here; 27.9 does too.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H20", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Grey Glass", dPMValue)
            AddPricingHistory("Grey Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62533, dLastPMValue)
        End If
        ' This last band is closed at 36.0, like the other routines: 36.0 uses H28, while 36.1
        ' keeps 999999.
        If (winProps.DV8_FrameHeightValue >= 28.0# AndAlso winProps.DV8_FrameHeightValue <= 36.0#) Then
            ' Add Price Mod for "Grey Glass"
            dPMValue = winPMC.ContainingUnit.Width
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H28", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Grey Glass", dPMValue)
            AddPricingHistory("Grey Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62534, dLastPMValue)
        End If
    End Sub

    ' Glass Mod
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62523(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow for the "Glue Chip Glass" mod with the Transom Rect Glue Chip Wood tables.
        Dim dPMValue As Single
        Dim dLastPMValue As Single

        ' This unconditional write means Glue Chip always has a value after this call, whatever
        ' the frame height.
        If True Then
            ' Add Price Mod for "Glue Chip Glass"
            dPMValue = 0

            dPMValue = dPMValue + 999999

            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Glue Chip Glass", dPMValue)
            AddPricingHistory("Glue Chip Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62522, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 6.0# AndAlso winProps.DV8_FrameHeightValue < 12.0#) Then
            ' Add Price Mod for "Glue Chip Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The base Glue Chip table covers heights from 6.0 up to but not including 12.0. A
                ' height of 6.0 itself is included.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Glue Chip Glass", dPMValue)
            AddPricingHistory("Glue Chip Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62518, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 12.0# AndAlso winProps.DV8_FrameHeightValue < 20.0#) Then
            ' Add Price Mod for "Glue Chip Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' At 12.0 the base band fails its < 12.0 test, so this H12 lookup runs instead.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H12", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Glue Chip Glass", dPMValue)
            AddPricingHistory("Glue Chip Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62519, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 20.0# AndAlso winProps.DV8_FrameHeightValue < 28.0#) Then
            ' Add Price Mod for "Glue Chip Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The H20 table serves heights from 20.0 up to but not including 28.0.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H20", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Glue Chip Glass", dPMValue)
            AddPricingHistory("Glue Chip Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62520, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 28.0# AndAlso winProps.DV8_FrameHeightValue <= 36.0#) Then
            ' Add Price Mod for "Glue Chip Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Closed at both ends: 28.0 and 36.0 both reach this H28 lookup.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H28", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Glue Chip Glass", dPMValue)
            AddPricingHistory("Glue Chip Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62521, dLastPMValue)
        End If
    End Sub

    ' Glass Mod
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62540(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow for the "Bronze Glass" mod. It uses the Bronze Grey Wood tables that the Grey
        ' routine also reads.
        Dim dPMValue As Single
        Dim dLastPMValue As Single

        ' The default must precede the bands so that, on a match, the looked-up price is the later
        ' Bronze write.
        If True Then
            ' Add Price Mod for "Bronze Glass"
            dPMValue = 0

            dPMValue = dPMValue + 999999

            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Bronze Glass", dPMValue)
            AddPricingHistory("Bronze Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62536, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 6.0# AndAlso winProps.DV8_FrameHeightValue < 12.0#) Then
            ' Add Price Mod for "Bronze Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Same base table as Grey. A width and height that price Grey from this table
                ' price Bronze from it too, though each is logged under its own name.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Bronze Glass", dPMValue)
            AddPricingHistory("Bronze Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62537, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 12.0# AndAlso winProps.DV8_FrameHeightValue < 20.0#) Then
            ' Add Price Mod for "Bronze Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Heights from 12.0 to just under 20.0 take the shared H12 table.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H12", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Bronze Glass", dPMValue)
            AddPricingHistory("Bronze Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62532, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 20.0# AndAlso winProps.DV8_FrameHeightValue < 28.0#) Then
            ' Add Price Mod for "Bronze Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' Exactly 20.0 and up to just under 28.0 take the shared H20 table.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H20", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Bronze Glass", dPMValue)
            AddPricingHistory("Bronze Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62538, dLastPMValue)
        End If
        If (winProps.DV8_FrameHeightValue >= 28.0# AndAlso winProps.DV8_FrameHeightValue <= 36.0#) Then
            ' Add Price Mod for "Bronze Glass"
            dPMValue = winPMC.ContainingUnit.Width
                ' The shared H28 table covers heights from 28.0 through 36.0. Any height outside
                ' 6.0 to 36.0 leaves only the 999999 write for Bronze.
                dPMValue = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H28", "0", dPMValue, 0, Nothing, m_iPriceBookID)
            dLastPMValue = dPMValue
            winPMC.SetPriceModValue("Bronze Glass", dPMValue)
            AddPricingHistory("Bronze Glass", dPMValue, iUnit, UNDEFINED_VALUE, , UNDEFINED_VALUE, "=", 62539, dLastPMValue)
        End If
    End Sub

#End Region


End Class
