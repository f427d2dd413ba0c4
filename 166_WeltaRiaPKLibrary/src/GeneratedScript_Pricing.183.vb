' Sets a window's "Base Price" price mod from frame-width lookups, picking the lookup table by
' which toplite jamb condition holds, and passes toplite pricing on to one of four further
' routines by toplite height condition. Each condition goes through a pair of fields on the
' WindowInfo_PB7 object: a CFNotSet_ flag that stays True until the condition has been evaluated,
' and a CF_ field that then holds the Boolean result. Within these routines, a named condition is
' evaluated by CustomCondition once and then reused, unless other code sets its CFNotSet_ flag
' back to True. When a jamb condition holds, the width comes from CalculateOtherPricingVariable
' and the price from DataAccess.LookupPricingDim under the current price book. The result is
' written to the PriceModContainer and then recorded in pricing history. The four jamb routines
' read the same five condition caches and differ only in the table names and history integers they
' pass.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Prices the toplite base by jamb band using the unsuffixed "Transom Rect Base Price PVC"
    ''' tables. The five blocks are separate Ifs rather than an ElseIf chain, so every band whose
    ''' condition holds does its own lookup, SetPriceModValue and history entry. If two held, the
    ''' later block's price would be the one left in "Base Price", while history would list both.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R66073(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
                ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' Holds the frame width going into the lookup, then is overwritten with the looked-up
        ' price before it is logged.
        Dim fValue As Single
        Dim fPrice As Single
        ' Handed to every lookup, and set back to zero before each call so no lookup starts from a
        ' code left by an earlier block.
        Dim rc As PricingReturnCodes

          ' Lazy evaluation: the first routine to reach this band evaluates and stores the
          ' condition, and later routines (R66074 to R66076 test the same fields) only read
          ' CF_isTopliteJamb055. Example: on a fresh window object the flag is True, so
          ' CustomCondition runs; say it returns False. The flag then drops to False, and every
          ' later check of this band goes straight to the If below with False.
          If winProps.CFNotSet_isTopliteJamb055 Then
            ' The rule text carries the band bounds (here 0 and 5.5). It is passed together with
            ' the price mod container and the current price book ID wrapped in a
            ' CustomPricingConditionParam.
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              ' The flag is cleared only after the result is stored. If CustomCondition throws,
              ' the flag stays True and the next call retries the evaluation instead of reading a
              ' result that was never set.
              winProps.CFNotSet_isTopliteJamb055 = False
          End If
          If winProps.CF_isTopliteJamb055 Then

                                ' Frame width on the rough dimension set, with both rounding
                                ' settings asking for nearest 0.01 (nearest 0.01 turns 35.678 into
                                ' 35.68). Nothing is passed for the second argument.
                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' Looks up the price by width in this band's table, with "0" and 0.0 as the other
                ' key arguments and m_iPriceBookID selecting the book. Across the bands of one
                ' routine, only the table name changes in this call.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    ' Because fValue is reused here, the history entry below records the price in
                    ' its value slot, not the width that was looked up.
                    fValue = fPrice
                    ' Replaces any earlier "Base Price" in the container, including one set by an
                    ' earlier band of this routine.
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                ' Logs the assignment with "=" as the operation and the unit
                                ' index, with the looked-up price in both the price and value
                                ' positions. The -1 arguments and this block's integer are passed
                                ' as given; each block uses its own integer.
                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64124, fValue, False)
            End If


          ' Same pattern for the 6.375 to 8.825 band, with its own pair of cache fields, so its
          ' result does not depend on the first band's.
          If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb63758825 = False
          End If
          If winProps.CF_isTopliteJamb63758825 Then

                                ' Width is recomputed in each block rather than shared, so a band
                                ' runs its lookup even when an earlier band did not.
                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                ' The history integer differs from the first block's, which keeps
                                ' the two bands' entries apart in history.
                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64128, fValue, False)
            End If


          ' Band from 9 to 9.75, priced from the "PVC 9" table.
          If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9975 = False
          End If
          If winProps.CF_isTopliteJamb9975 Then

                                ' Same rough-set, nearest-0.01 width as the other bands.
                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64132, fValue, False)
            End If


          ' Band from 9.825 to 11.5, priced from the "PVC 10-11" table.
          If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9825115 = False
          End If
          If winProps.CF_isTopliteJamb9825115 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    ' Still "Base Price": every band in these jamb routines writes the same mod
                    ' name, which is why the order of blocks decides what remains when more than
                    ' one holds.
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64133, fValue, False)
            End If


          ' Last band, 11.625 to 13.5, priced from the "PVC 12-13" table. Being last, its price is
          ' the one kept if it holds along with an earlier band.
          If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb11625135 = False
          End If
          If winProps.CF_isTopliteJamb11625135 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64134, fValue, False)
            End If

    End Sub

    ''' <summary>
    ''' Same five jamb bands as R66073, reading the same cache fields, so if R66073 already ran for
    ''' this window, none of its conditions is evaluated again. The lookups go to the tables
    ''' carrying the H12 suffix, and each history entry carries a different integer from R66073's.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R66074(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
                ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fValue As Single
        Dim fPrice As Single
        Dim rc As PricingReturnCodes

          ' On a window already seen by R66073 this flag is already False, and only the stored
          ' result is read.
          If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb055 = False
          End If
          If winProps.CF_isTopliteJamb055 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' Only the table name (H12 suffix) and the history integer below differ from the
                ' matching block in R66073. Width, price book and mod name are unchanged.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H12", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                ' The integer here is one above R66073's first block; each
                                ' routine/band pair has its own.
                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64125, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb63758825 = False
          End If
          If winProps.CF_isTopliteJamb63758825 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H12 table for the 6.375 to 8.825 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H12", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64129, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9975 = False
          End If
          If winProps.CF_isTopliteJamb9975 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H12 table for the 9 to 9.75 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H12", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64135, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9825115 = False
          End If
          If winProps.CF_isTopliteJamb9825115 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H12 table for the 9.825 to 11.5 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H12", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64136, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb11625135 = False
          End If
          If winProps.CF_isTopliteJamb11625135 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H12 table for the last band. As in R66073, a later match overwrites "Base Price"
                ' set by an earlier one.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H12", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64137, fValue, False)
            End If

    End Sub

    ''' <summary>
    ''' Same jamb-band routine as R66073 and R66074, reading the same cached conditions, but looking
    ''' prices up in the tables with the H20 suffix. If this routine and another jamb routine both
    ''' run for one window, the one that runs later leaves its price in "Base Price".
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R66075(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
                ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fValue As Single
        Dim fPrice As Single
        Dim rc As PricingReturnCodes

          If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb055 = False
          End If
          If winProps.CF_isTopliteJamb055 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H20 table for the 0 to 5.5 band; the width arguments match every other block.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H20", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64126, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb63758825 = False
          End If
          If winProps.CF_isTopliteJamb63758825 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H20 table for the 6.375 to 8.825 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H20", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64130, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9975 = False
          End If
          If winProps.CF_isTopliteJamb9975 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H20 table for the 9 to 9.75 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H20", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64138, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9825115 = False
          End If
          If winProps.CF_isTopliteJamb9825115 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H20 table for the 9.825 to 11.5 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H20", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64139, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb11625135 = False
          End If
          If winProps.CF_isTopliteJamb11625135 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H20 table for the last band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H20", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64140, fValue, False)
            End If

    End Sub

    ''' <summary>
    ''' Last of the four jamb-band routines, using the tables with the H28 suffix; its conditions,
    ''' width calculation and write to "Base Price" match R66073. Each history integer here differs
    ''' from those of the other three routines.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R66076(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
                ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fValue As Single
        Dim fPrice As Single
        Dim rc As PricingReturnCodes

          If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb055 = False
          End If
          If winProps.CF_isTopliteJamb055 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H28 table for the 0 to 5.5 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H28", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64127, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb63758825 = False
          End If
          If winProps.CF_isTopliteJamb63758825 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H28 table for the 6.375 to 8.825 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H28", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64131, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9975 = False
          End If
          If winProps.CF_isTopliteJamb9975 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H28 table for the 9 to 9.75 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H28", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64141, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb9825115 = False
          End If
          If winProps.CF_isTopliteJamb9825115 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H28 table for the 9.825 to 11.5 band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H28", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64142, fValue, False)
            End If


          If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteJamb11625135 = False
          End If
          If winProps.CF_isTopliteJamb11625135 Then

                                fValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Nearest, 0.01!, RoundingDirections.Nearest, 0.01!, "Frame Width")
                rc = CType(0, PricingReturnCodes)
                ' H28 table for the last band.
                fPrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H28", "0", fValue, 0.0!, rc, m_iPriceBookID)
                    fValue = fPrice
                    winPMC.SetPriceModValue("Base Price", fPrice)

                                AddPricingHistory("Base Price", fPrice, iUnit, -1.0!, -1, -1.0!, "=", 64143, fValue, False)
            End If

    End Sub

    ''' <summary>
    ''' Routes a toplite to one of four further routines by height band: 10 to 12.99, 13 to 19.99,
    ''' 20 to 27.99 and 28 to 36. It sets no price and writes no history itself. It only evaluates
    ''' each height condition, with the same CFNotSet_/CF_ caching as the jamb bands, and forwards
    ''' all five arguments unchanged.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R66042(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
                ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


          ' Height conditions have their own cache fields, separate from the jamb ones, so
          ' evaluating a height band never sets or reads a jamb result.
          If winProps.CFNotSet_isTopliteHeight101299 Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteHeight101299 = False
          End If
          ' Separate Ifs: every height band whose condition holds calls its routine, in the order
          ' written, and nothing stops a later band from running after an earlier one.
          If winProps.CF_isTopliteHeight101299 Then

                                    ' Receives the same container and unit index, so whatever
                                    ' price mods it sets land in this window's PriceModContainer
                                    ' alongside the others.
                                    GeneratePriceMods_PB7_R66048(wsProps, winProps, gaProps, winPMC, iUnit)
            End If


          If winProps.CFNotSet_isTopliteHeight131999 Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteHeight131999 = False
          End If
          If winProps.CF_isTopliteHeight131999 Then

                                    ' Band from 13 to 19.99 calls R66054 with the same arguments.
                                    GeneratePriceMods_PB7_R66054(wsProps, winProps, gaProps, winPMC, iUnit)
            End If


          If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteHeight202799 = False
          End If
          If winProps.CF_isTopliteHeight202799 Then

                                    ' Band from 20 to 27.99 calls R66060.
                                    GeneratePriceMods_PB7_R66060(wsProps, winProps, gaProps, winPMC, iUnit)
            End If


          ' The last band's rule text ends at 36, a whole number, unlike the .99 upper bounds of
          ' the three bands before it.
          If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
              winProps.CFNotSet_isTopliteHeight2836 = False
          End If
          If winProps.CF_isTopliteHeight2836 Then

                                    ' Band from 28 to 36 calls R66066, which runs after any
                                    ' earlier band's routine.
                                    GeneratePriceMods_PB7_R66066(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

    End Sub

End Class
