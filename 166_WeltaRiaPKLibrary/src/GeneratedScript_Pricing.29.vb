' Six pricing rules price a rectangular transom lite from the window's frame height and the
' containing unit's width. Each rule puts the frame height into one of four height bands, looks up
' a price for the unit width in that band's named table under the current price book, writes the
' result to the container's "Lite Price" modifier, and logs a pricing history entry. Five rules
' overwrite "Lite Price" and log "=". The Low E rule adds its lookup to the value already there
' and logs "+", so it relies on running after a rule that set the base lite price on the same
' container.
Option Strict Off
Option Explicit On
Imports WeltaRia.Data
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' The four If tests share bounds, so at most one branch runs per call. For example, a frame
    ''' height of 20 fails the first two tests (20 &gt; 19.875) and passes the third, so the H20
    ''' table is used. A height of exactly 11.875 goes to the H06 branch, because every lower bound
    ''' is exclusive.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R57000(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' fNewCost keeps the raw table result. In rules that overwrite it equals fPrice, but
        ' history still takes it as its own argument.
        Dim fNewCost As Single
        Dim fPrice As Single

        ' This test has no lower bound, so zero or negative heights also land in this first band.
        If winProps.DV66_FrameHeightValue <= 11.875 Then

            ' fPrice first holds the unit width as the lookup key and is then reused for the
            ' looked-up price.
            fPrice = winPMC.ContainingUnit.Width

            ' The table name picks the band. The width is the only varying dimension passed, and
            ' m_iPriceBookID ties the lookup to the active price book, which is inherited state
            ' shared by every rule here.
            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H06", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            ' This replaces any earlier "Lite Price" on this container rather than adding to it.
            winPMC.SetPriceModValue("Lite Price", fPrice)
            ' The logged total and logged cost are the same value here because nothing is added to
            ' the lookup result.
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56993, fNewCost, False)

        End If

        ' The exclusive lower bound 11.875 matches the inclusive upper bound of the branch above.
        ' Adjacent bands therefore neither overlap nor leave a gap, and if one bound changes, the
        ' matching bound in the neighbouring branch must change with it.
        If winProps.DV66_FrameHeightValue <= 19.875 AndAlso winProps.DV66_FrameHeightValue > 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H12", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56992, fNewCost, False)

        End If

        ' Heights from just above 19.875 up to 27.875 use the H20 table.
        If winProps.DV66_FrameHeightValue <= 27.875 AndAlso winProps.DV66_FrameHeightValue > 19.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H20", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56994, fNewCost, False)

        End If

        ' The top band ends at 36. A taller frame fails all four tests, so no lite price is
        ' written and no history entry is logged.
        If winProps.DV66_FrameHeightValue <= 36 AndAlso winProps.DV66_FrameHeightValue > 27.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H28", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            ' The constant passed here differs from the other branches. Keeping each branch's
            ' value distinct keeps its history entries apart from the others.
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56995, fNewCost, False)

        End If

    End Sub

    ''' <summary>
    ''' Uses the same four bands and overwrite behaviour as the Bronze Grey rule, but reads the
    ''' Sandblast tables.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R57005(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fNewCost As Single
        Dim fPrice As Single

        If winProps.DV66_FrameHeightValue <= 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            ' Only the table name differs from the matching band in the other overwrite rules. The
            ' width, the zero arguments and the price book ID are passed the same way.
            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H06", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56996, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 19.875 AndAlso winProps.DV66_FrameHeightValue > 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H12", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56997, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 27.875 AndAlso winProps.DV66_FrameHeightValue > 19.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H20", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56998, fNewCost, False)

        End If

        ' Band edges are repeated as literals in every rule, so any band change has to be made in
        ' all six methods.
        If winProps.DV66_FrameHeightValue <= 36 AndAlso winProps.DV66_FrameHeightValue > 27.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H28", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 56999, fNewCost, False)

        End If

    End Sub

    ''' <summary>
    ''' Same band layout and overwrite behaviour, reading the Pinhead tables.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R57010(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fNewCost As Single
        Dim fPrice As Single

        If winProps.DV66_FrameHeightValue <= 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H06", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            ' Each history call passes -1 for the same three positions in every branch of this
            ' file.
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57001, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 19.875 AndAlso winProps.DV66_FrameHeightValue > 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H12", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57002, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 27.875 AndAlso winProps.DV66_FrameHeightValue > 19.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H20", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57003, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 36 AndAlso winProps.DV66_FrameHeightValue > 27.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H28", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57004, fNewCost, False)

        End If

    End Sub

    ''' <summary>
    ''' Same band layout and overwrite behaviour, reading the Glue Chip tables.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R57012(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fNewCost As Single
        Dim fPrice As Single

        If winProps.DV66_FrameHeightValue <= 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H06", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57006, fNewCost, False)

        End If

        ' A height such as 15 fails the first test (15 > 11.875) and passes this one, so it is
        ' priced from the H12 table.
        If winProps.DV66_FrameHeightValue <= 19.875 AndAlso winProps.DV66_FrameHeightValue > 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H12", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57007, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 27.875 AndAlso winProps.DV66_FrameHeightValue > 19.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H20", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57008, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 36 AndAlso winProps.DV66_FrameHeightValue > 27.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H28", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57009, fNewCost, False)

        End If

    End Sub

    ''' <summary>
    ''' Unlike the other rules, this one accumulates. For example, if "Lite Price" already holds 40
    ''' and the Low E table returns 15, then fNewCost is 15, 55 is stored, and history records 55 as
    ''' the total and 15 as the added cost with "+". If an overwriting rule runs on the same
    ''' container afterwards, it replaces this sum.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R57017(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fNewCost As Single
        Dim fPrice As Single

        ' Same band bounds as the overwrite rules, so a frame taller than 36 adds nothing.
        If winProps.DV66_FrameHeightValue <= 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Low E H06", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            ' The current container value is read after the lookup and just before writing back,
            ' so the stored result is the previous lite price plus this band's table price.
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            ' The "+" marker and the separate fNewCost let the history tell this addition apart
            ' from the "=" entries written by the base rules.
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "+", 57011, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 19.875 AndAlso winProps.DV66_FrameHeightValue > 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Low E H12", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "+", 57013, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 27.875 AndAlso winProps.DV66_FrameHeightValue > 19.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Low E H20", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            ' Same accumulation as the lower bands. Only the table name and history constant
            ' change.
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "+", 57014, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 36 AndAlso winProps.DV66_FrameHeightValue > 27.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Low E H28", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            ' Because this reads "Lite Price" again, calling the rule twice on one container adds
            ' the Low E price twice.
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "+", 57015, fNewCost, False)

        End If

    End Sub

    ''' <summary>
    ''' Unlike the Low E rule, this one overwrites "Lite Price", so any value set earlier on the
    ''' container, including an accumulated sum, is replaced.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R57021(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fNewCost As Single
        Dim fPrice As Single

        If winProps.DV66_FrameHeightValue <= 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            ' The table names in this rule use a lowercase "e", so they must match the stored
            ' table names exactly as written here.
            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H06", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57016, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 19.875 AndAlso winProps.DV66_FrameHeightValue > 11.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H12", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57018, fNewCost, False)

        End If

        ' Heights up to 27.875 that exceed 19.875 use the H20 Triple Low e table.
        If winProps.DV66_FrameHeightValue <= 27.875 AndAlso winProps.DV66_FrameHeightValue > 19.875 Then

            fPrice = winPMC.ContainingUnit.Width

            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H20", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57019, fNewCost, False)

        End If

        If winProps.DV66_FrameHeightValue <= 36 AndAlso winProps.DV66_FrameHeightValue > 27.875 Then

            fPrice = winPMC.ContainingUnit.Width

            ' For the top band (above 27.875 up to 36), the lookup again keys on the unit width
            ' only. Frame height only decides which table is read.
            fPrice = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H28", "0", fPrice, 0, 0, m_iPriceBookID)

            'Store the value before adding any other modifiers
            fNewCost = fPrice
            winPMC.SetPriceModValue("Lite Price", fPrice)
            ' Like the other overwrite branches, the stored value and logged cost are identical,
            ' and "=" marks that the earlier value was replaced.
            AddPricingHistory("Lite Price", fPrice, iUnit, -1, -1, -1, "=", 57020, fNewCost, False)

        End If

    End Sub

End Class
