' Sets a transom window's base price for price book 9 by looking up the unit's rounded frame width
' in a price table, with the table chosen by which of five jamb conditions holds. Four price-mod
' methods (77847 to 77850) run the same five-rung ladder and differ only in the table-name suffix
' (none, H12, H20, H28) and the history ids they log. Each condition result is cached on the
' shared WindowInfo_PB9 in a CF_ flag, and a CFNotSet_ flag records that it was computed, so the
' four methods reuse one answer whichever order they run in. A matching rung rounds the width,
' looks up the price, stores it as Base Price in the container and appends a pricing-history row.
Imports WeltaRia.Data

'*********************************************************************************************
'
' PriceMods - auto-generated Price Mods for PriceBook(ID=9)Name=><![CDATA[Phantom]]>
'
'*********************************************************************************************

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    '----------------------------------------------------------------------------------------

    ''' <remarks>Generated from Price mod in PriceBook (ID=9, Name=Phantom)
    ''' 
    ''' WindowSet (Id=0, Name=Unassigned)
    ''' PriceMod (ID=77847, Name=Tl Transom Base Price TL)</remarks>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77847( _
           ByVal wsProps As WindowSetInfo_PB9 _
            , ByVal winProps As WindowInfo_PB9 _
            , ByVal gaProps As GrilleAppInfo_PB9 _
            , ByVal winPMC As NonCS_Pricing.PriceModContainer _
            , ByVal iUnit As Integer _
    )


        '//'***** PriceMod Start:  PK77847 Tl Transom Base Price TL *****//

        If (winProps.CFNotSet_isTopliteJamb055) Then
            ' CustomCondition evaluates the condition text against the unit and price book carried
            ' by the new CustomPricingConditionParam. The result is stored on winProps rather than
            ' in a local, so the other three price mods in this class read the same answer instead
            ' of evaluating it again.
            winProps.CF_isTopliteJamb055 = CustomCondition( _
                "isTopliteJamb(0|5.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            ' The flag is cleared only after the result is stored, which keeps the cache
            ' consistent. Without this line, CustomCondition would run again in every method here
            ' and on every later call with the same winProps.
            winProps.CFNotSet_isTopliteJamb055 = False
        End If

        ' This reads the cached flag, not a fresh evaluation, so a result computed earlier for
        ' this winProps is reused as is. Nothing in this file sets a CFNotSet_ flag back to True.
        If (winProps.CF_isTopliteJamb055) Then

            ' Gets the containing unit's Frame Width from the Insert_Outsert dimension set, with
            ' Up and 0.01 passed in both rounding slots. The lookup below therefore receives the
            ' rounded value, not the raw measurement. Every rung in the file passes these exact
            ' arguments, so only the table they feed changes from rung to rung.
            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            ' The initial 0 is replaced by the lookup before any read. The lookup's value is the
            ' one that both the container and the history row receive.
            Dim myFinalPrice As Single = 0

            ' Reads table 'Transom Rect Base Hybrid 5 ' with key "0" and the rounded width, scoped
            ' to m_iPriceBookID. The name is passed exactly as written, trailing space included,
            ' so the stored table name must match that text.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 5 " _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            ' Nothing adjusts the price between the lookup and here, so this snapshot equals
            ' myFinalPrice. It is passed as the last numeric argument of AddPricingHistory.
            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Logs the assignment with operator "=" and history id 78970 for unit iUnit. It runs
            ' right after SetPriceModValue, so the history row and the container hold the same
            ' figure for this rung.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78970, myBasePriceNow, False _
            )

        End If '// expression
        ' Second rung, for the range 6.375 to 8.825. It has its own cache pair and is evaluated
        ' whether or not the first condition held, because the rungs are separate If statements,
        ' not ElseIf.
        If (winProps.CFNotSet_isTopliteJamb63758825) Then
            ' On a first evaluation this calls CustomCondition with the same container and price
            ' book as the first rung; only the range text differs.
            winProps.CF_isTopliteJamb63758825 = CustomCondition( _
                "isTopliteJamb(6.375|8.825)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            ' Marks this range's result as computed, so PK77848, PK77849 and PK77850 skip the
            ' evaluation for this winProps.
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If

        ' If this condition and an earlier one both held, both rungs would write Base Price under
        ' the same key and both would add history rows. The last matching rung in file order runs
        ' last.
        If (winProps.CF_isTopliteJamb63758825) Then

            ' Recomputed rather than reused from the first rung, because each rung declares its
            ' own local. The arguments, and so the width, are identical.
            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Table 'Transom Rect Base Hybrid 6-8 ' supplies the price for this range, again with
            ' a trailing space in the name.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 6-8 " _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' History id 78971 identifies this rung. Across the five ranges of PK77847 the ids run
            ' 78970, 78971, 78972, 78973, 78974 in file order.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78971, myBasePriceNow, False _
            )

        End If '// expression
        ' Third rung, for jamb range 9 to 9.75, with its own cached flag pair.
        If (winProps.CFNotSet_isTopliteJamb9975) Then
            winProps.CF_isTopliteJamb9975 = CustomCondition( _
                "isTopliteJamb(9|9.75)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            ' Cleared once the result is stored, as in the rungs above.
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If

        If (winProps.CF_isTopliteJamb9975) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Unlike the two tables above, 'Transom Rect Base Hybrid 9' has no trailing space, and
            ' the name must match the stored table exactly.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 9" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78972 marks the 9 to 9.75 rung of PK77847.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78972, myBasePriceNow, False _
            )

        End If '// expression
        ' Fourth rung, for jamb range 9.825 to 11.5.
        If (winProps.CFNotSet_isTopliteJamb9825115) Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition( _
                "isTopliteJamb(9.825|11.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If

        If (winProps.CF_isTopliteJamb9825115) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Example: a window whose isTopliteJamb(9.825|11.5) condition holds is priced from
            ' 'Transom Rect Base Hybrid 10-11' at its rounded Frame Width, and the result is
            ' logged as id 78973.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 10-11" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78973, myBasePriceNow, False _
            )

        End If '// expression
        ' Last rung, for jamb range 11.625 to 13.5. After it the method ends. If none of the five
        ' conditions held, this price mod sets no Base Price and adds no history.
        If (winProps.CFNotSet_isTopliteJamb11625135) Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition( _
                "isTopliteJamb(11.625|13.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If

        If (winProps.CF_isTopliteJamb11625135) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Table 'Transom Rect Base Hybrid 12-13' prices the widest jamb range handled in this
            ' file.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 12-13" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78974 closes the sequence for PK77847.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78974, myBasePriceNow, False _
            )

        End If '// expression

        '//'***** PriceMod End:  PK77847 Tl Transom Base Price TL *****//

    End Sub

    '----------------------------------------------------------------------------------------

    ''' <remarks>Generated from Price mod in PriceBook (ID=9, Name=Phantom)
    ''' 
    ''' WindowSet (Id=0, Name=Unassigned)
    ''' PriceMod (ID=77848, Name=Tl Transom Base Price TL Reverse)</remarks>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77848( _
           ByVal wsProps As WindowSetInfo_PB9 _
            , ByVal winProps As WindowInfo_PB9 _
            , ByVal gaProps As GrilleAppInfo_PB9 _
            , ByVal winPMC As NonCS_Pricing.PriceModContainer _
            , ByVal iUnit As Integer _
    )


        '//'***** PriceMod Start:  PK77848 Tl Transom Base Price TL Reverse *****//

        If (winProps.CFNotSet_isTopliteJamb055) Then
            ' This uses the same cached flag as PK77847. If that method already ran for this
            ' winProps, this block is skipped and the stored result decides the rung.
            winProps.CF_isTopliteJamb055 = CustomCondition( _
                "isTopliteJamb(0|5.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            ' This has an effect only when PK77848 is the first of the four methods to reach this
            ' condition for the window.
            winProps.CFNotSet_isTopliteJamb055 = False
        End If

        ' Whichever method computed the flag, the answer is the same here. PK77848 therefore
        ' prices the same jamb range as PK77847, but from its H12 tables.
        If (winProps.CF_isTopliteJamb055) Then

            ' This is the same width calculation as in PK77847, so the same window gives the same
            ' rounded lookup input in both methods.
            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' The H12 variant of the first-range table, 'Transom Rect Base Hybrid 5 H12'. Apart
            ' from this name and the history id, the rung is identical to its PK77847 counterpart.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 5 H12" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            ' The snapshot equals the looked-up price, as in the other rungs.
            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' History ids for PK77848 run from 78975 to 78979, continuing straight on from the
            ' last id of PK77847.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78975, myBasePriceNow, False _
            )

        End If '// expression
        ' Second rung of PK77848. It reuses the 6.375 to 8.825 cache pair that PK77847 shares.
        If (winProps.CFNotSet_isTopliteJamb63758825) Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition( _
                "isTopliteJamb(6.375|8.825)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If

        ' If more than one of these methods runs for the same container, each writes Base Price
        ' under the same key. The order of the calls then decides which table's price is written
        ' last.
        If (winProps.CF_isTopliteJamb63758825) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Example: a window matching isTopliteJamb(6.375|8.825) reads 'Transom Rect Base
            ' Hybrid 6-8 H12' here and logs id 78976, one past the 78975 of this method's first
            ' range.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 6-8 H12" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Logs the 6-8 H12 price with id 78976.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78976, myBasePriceNow, False _
            )

        End If '// expression
        ' Third rung of PK77848, for range 9 to 9.75.
        If (winProps.CFNotSet_isTopliteJamb9975) Then
            winProps.CF_isTopliteJamb9975 = CustomCondition( _
                "isTopliteJamb(9|9.75)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9975 = False
        End If

        If (winProps.CF_isTopliteJamb9975) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Table 'Transom Rect Base Hybrid 9 H12' is keyed, as everywhere here, by "0" and the
            ' rounded Frame Width.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 9 H12" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78977.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78977, myBasePriceNow, False _
            )

        End If '// expression
        ' Fourth rung of PK77848, for range 9.825 to 11.5.
        If (winProps.CFNotSet_isTopliteJamb9825115) Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition( _
                "isTopliteJamb(9.825|11.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If

        If (winProps.CF_isTopliteJamb9825115) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 10-11 H12'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 10-11 H12" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78978.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78978, myBasePriceNow, False _
            )

        End If '// expression
        ' Last rung of PK77848, for range 11.625 to 13.5.
        If (winProps.CFNotSet_isTopliteJamb11625135) Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition( _
                "isTopliteJamb(11.625|13.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If

        If (winProps.CF_isTopliteJamb11625135) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 12-13 H12'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 12-13 H12" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78979 is the last id of PK77848.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78979, myBasePriceNow, False _
            )

        End If '// expression

        '//'***** PriceMod End:  PK77848 Tl Transom Base Price TL Reverse *****//

    End Sub

    '----------------------------------------------------------------------------------------

    ''' <remarks>Generated from Price mod in PriceBook (ID=9, Name=Phantom)
    ''' 
    ''' WindowSet (Id=0, Name=Unassigned)
    ''' PriceMod (ID=77849, Name=Tl Transom Base Price TL H20)</remarks>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77849( _
           ByVal wsProps As WindowSetInfo_PB9 _
            , ByVal winProps As WindowInfo_PB9 _
            , ByVal gaProps As GrilleAppInfo_PB9 _
            , ByVal winPMC As NonCS_Pricing.PriceModContainer _
            , ByVal iUnit As Integer _
    )


        '//'***** PriceMod Start:  PK77849 Tl Transom Base Price TL H20 *****//

        If (winProps.CFNotSet_isTopliteJamb055) Then
            ' First rung of PK77849, the H20 set. It is evaluated only if none of the other
            ' methods has cached the 0 to 5.5 result yet.
            winProps.CF_isTopliteJamb055 = CustomCondition( _
                "isTopliteJamb(0|5.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb055 = False
        End If

        ' The same cached answer selects the rung here. The H20 suffix on the table name is the
        ' only pricing difference from PK77847 and PK77848.
        If (winProps.CF_isTopliteJamb055) Then

            ' Same rounded Frame Width input as in every other rung.
            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 5 H20'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 5 H20" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' History ids for PK77849 run from 78980 to 78984 across its five ranges.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78980, myBasePriceNow, False _
            )

        End If '// expression
        ' Second rung of PK77849, for range 6.375 to 8.825.
        If (winProps.CFNotSet_isTopliteJamb63758825) Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition( _
                "isTopliteJamb(6.375|8.825)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If

        If (winProps.CF_isTopliteJamb63758825) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 6-8 H20'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 6-8 H20" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78981.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78981, myBasePriceNow, False _
            )

        End If '// expression
        ' Third rung of PK77849, for range 9 to 9.75.
        If (winProps.CFNotSet_isTopliteJamb9975) Then
            winProps.CF_isTopliteJamb9975 = CustomCondition( _
                "isTopliteJamb(9|9.75)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9975 = False
        End If

        If (winProps.CF_isTopliteJamb9975) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Example: with isTopliteJamb(9|9.75) true, this method prices from 'Transom Rect Base
            ' Hybrid 9 H20' and logs id 78982, the middle of its five ids.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 9 H20" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78982.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78982, myBasePriceNow, False _
            )

        End If '// expression
        ' Fourth rung of PK77849, for range 9.825 to 11.5.
        If (winProps.CFNotSet_isTopliteJamb9825115) Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition( _
                "isTopliteJamb(9.825|11.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If

        If (winProps.CF_isTopliteJamb9825115) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 10-11 H20'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 10-11 H20" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78983.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78983, myBasePriceNow, False _
            )

        End If '// expression
        ' Last rung of PK77849, for range 11.625 to 13.5.
        If (winProps.CFNotSet_isTopliteJamb11625135) Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition( _
                "isTopliteJamb(11.625|13.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If

        If (winProps.CF_isTopliteJamb11625135) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 12-13 H20'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 12-13 H20" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78984 ends PK77849's sequence.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78984, myBasePriceNow, False _
            )

        End If '// expression

        '//'***** PriceMod End:  PK77849 Tl Transom Base Price TL H20 *****//

    End Sub

    '----------------------------------------------------------------------------------------

    ''' <remarks>Generated from Price mod in PriceBook (ID=9, Name=Phantom)
    ''' 
    ''' WindowSet (Id=0, Name=Unassigned)
    ''' PriceMod (ID=77850, Name=Tl Transom Base Price TL H28)</remarks>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77850( _
           ByVal wsProps As WindowSetInfo_PB9 _
            , ByVal winProps As WindowInfo_PB9 _
            , ByVal gaProps As GrilleAppInfo_PB9 _
            , ByVal winPMC As NonCS_Pricing.PriceModContainer _
            , ByVal iUnit As Integer _
    )


        '//'***** PriceMod Start:  PK77850 Tl Transom Base Price TL H28 *****//

        If (winProps.CFNotSet_isTopliteJamb055) Then
            ' First rung of PK77850, the H28 set. Like the other methods, it fills the shared 0 to
            ' 5.5 cache only if that result has not been computed yet.
            winProps.CF_isTopliteJamb055 = CustomCondition( _
                "isTopliteJamb(0|5.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb055 = False
        End If

        ' Selected by the same cached result as the matching rungs of the other three methods.
        If (winProps.CF_isTopliteJamb055) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 5 H28'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 5 H28" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' History ids for PK77850 run from 78985 to 78989. Across the four methods that gives
            ' twenty consecutive ids, one per rung, starting at 78970.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78985, myBasePriceNow, False _
            )

        End If '// expression
        ' Second rung of PK77850, for range 6.375 to 8.825.
        If (winProps.CFNotSet_isTopliteJamb63758825) Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition( _
                "isTopliteJamb(6.375|8.825)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If

        If (winProps.CF_isTopliteJamb63758825) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 6-8 H28'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 6-8 H28" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78986.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78986, myBasePriceNow, False _
            )

        End If '// expression
        ' Third rung of PK77850, for range 9 to 9.75.
        If (winProps.CFNotSet_isTopliteJamb9975) Then
            winProps.CF_isTopliteJamb9975 = CustomCondition( _
                "isTopliteJamb(9|9.75)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9975 = False
        End If

        If (winProps.CF_isTopliteJamb9975) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 9 H28'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 9 H28" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78987.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78987, myBasePriceNow, False _
            )

        End If '// expression
        ' Fourth rung of PK77850, for range 9.825 to 11.5.
        If (winProps.CFNotSet_isTopliteJamb9825115) Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition( _
                "isTopliteJamb(9.825|11.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If

        If (winProps.CF_isTopliteJamb9825115) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 10-11 H28'.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 10-11 H28" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78988.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78988, myBasePriceNow, False _
            )

        End If '// expression
        ' Last rung in the file, for range 11.625 to 13.5. If no condition held, PK77850 leaves
        ' the container's Base Price untouched.
        If (winProps.CFNotSet_isTopliteJamb11625135) Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition( _
                "isTopliteJamb(11.625|13.5)" _
                , _
                New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID) _
                    )

            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If

        If (winProps.CF_isTopliteJamb11625135) Then

            Dim myOtherPricingVariable As Single = CalculateOtherPricingVariable( _
            winPMC.ContainingUnit _
            , Nothing _
            , DimensionSets.Insert_Outsert _
            , RoundingDirections.Up _
            , 0.01 _
            , RoundingDirections.Up _
            , 0.01 _
            , "Frame Width" _
                        )

            Dim myFinalPrice As Single = 0

            ' Reads 'Transom Rect Base Hybrid 12-13 H28'. Example: with the 11.625 to 13.5
            ' condition true, the price stored as Base Price comes from this table at the rounded
            ' Frame Width.
            myFinalPrice = DataAccess.LookupPricingDim( _
            "Transom Rect Base Hybrid 12-13 H28" _
            , "0" _
            , myOtherPricingVariable _
            , 0 _
            , Nothing _
            , m_iPriceBookID _
            )

            Dim myBasePriceNow As Single = myFinalPrice

            ''Set the first note = to the base price.
            winPMC.SetPriceModValue("Base Price", myFinalPrice)
            ' Id 78989 is the final history id written in this file.
            Me.AddPricingHistory("Base Price", _
            myFinalPrice, iUnit, _
            -1, CType(-1, SubUnitTypes), -1, _
            "=", 78989, myBasePriceNow, False _
            )

        End If '// expression

        '//'***** PriceMod End:  PK77850 Tl Transom Base Price TL H28 *****//

    End Sub

End Class
