' Sets a window's "Grille Price" price mod by choosing a pricing table from the window's series,
' the grille values iGAI and iGPI, and the typical-grille-pattern condition, then looking up a
' price by the containing unit's width. GeneratePriceMods_PB9_R77208 dispatches on the series:
' series 2, 19 and 6 go to GeneratePriceMods_PB9_R77174, and series 4 and 5 go to
' GeneratePriceMods_PB9_R77175. Those two methods share one nine-branch layout and differ only in
' table names and history numbers. The typical-pattern condition is computed through
' CustomCondition only while its CFNotSet flag on winProps is True, and the result is then reused.
' Every price that is set is also recorded with AddPricingHistory.
Imports WeltaRia
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "JOB PriceMod Generation"

#Region "PriceMod Generation"

#Region "Price Book 9 Rev 2 PriceMod Generation"

    '   ==========================================================
    ' <summary>
    '   R77208 Generate alum sliding patio grilles by series
    '   06-02-17 version 1.0.592
    ' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77208(ByVal wsProps As WindowSetInfo_PB9, _
                                            ByVal winProps As WindowInfo_PB9, _
                                            ByVal gaProps As GrilleAppInfo_PB9, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)

        ' A window has one iSeriesID, so at most one of these two dispatches runs. A series other
        ' than 2, 19, 6, 4 or 5 falls through both, leaving the price-mod container and pricing
        ' history untouched.
        If winProps.iSeriesID = 2 OrElse _
            winProps.iSeriesID = 19 OrElse _
            winProps.iSeriesID = 6 Then GeneratePriceMods_PB9_R77174(wsProps, winProps, gaProps, winPMC, iUnit)

        ' Series 4 and 5 use the same branch logic as the call above but read the "Ren S2" tables.
        ' Example: iSeriesID = 5 skips the first If and calls GeneratePriceMods_PB9_R77175 with
        ' the same five arguments.
        If winProps.iSeriesID = 4 OrElse _
            winProps.iSeriesID = 5 Then GeneratePriceMods_PB9_R77175(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub '   PriceModGeneratePriceMods_PB9_R77208


    '   ==========================================================
    ' <summary>
    '   R77174 Generate alum sliding patio grilles 
    '   06-02-17 version 1.0.592
    ' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77174(ByVal wsProps As WindowSetInfo_PB9, _
                                            ByVal winProps As WindowInfo_PB9, _
                                            ByVal gaProps As GrilleAppInfo_PB9, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)
        ' Receives each lookup result and is written both to the "Grille Price" price mod and to
        ' the pricing history. It is declared Single despite its prefix, so fractional prices pass
        ' through unchanged.
        Dim iPrice As Single
        ' Holds the containing unit's width, which is the only dimension given to each lookup; the
        ' second dimension is always passed as 0.
        Dim fMult As Single
        ' Passed to every LookupPricingDim call in this method; nothing after the lookup branches
        ' on its value.
        Dim eReturnCode As PricingReturnCodes

        ' In VB, AndAlso binds tighter than OrElse, so this reads as (iGAI = 1 And iGPI = 2) Or
        ' (iGAI = 2 And iGPI = 2). iGAI 1 and 2 therefore share one table. Each of the nine Ifs
        ' below tests a different (iGAI, iGPI) pair, so at most one can set "Grille Price". Any
        ' other pair sets nothing and adds no history.
        If gaProps.iGAI = 1 AndAlso winProps.iGPI = 2 OrElse _
           gaProps.iGAI = 2 AndAlso winProps.iGPI = 2 Then
            ' Lazy evaluation: CustomCondition runs only while the NotSet flag is True. Every
            ' branch carries this same guard, so whichever branch matches pays for the evaluation
            ' at most once, and a value already stored on winProps is reused.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                ' The condition is named by string and receives the price-mod container plus the
                ' current price book ID. It returns a Boolean that decides whether any grille
                ' price is set at all.
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' Clearing the flag after storing the result is what keeps later guarded checks
                ' from calling CustomCondition again. If this line were dropped, every matching
                ' branch would re-run the condition.
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' When the pattern is not typical, this branch sets nothing, and the remaining
            ' branches cannot match because they test different (iGAI, iGPI) pairs. "Grille Price"
            ' is then left as it was before the call.
            If winProps.CF_IsTypicalGrillePattern Then
                ' Width is read from the unit that contains the window (winPMC.ContainingUnit),
                ' not from winProps.
                fMult = winPMC.ContainingUnit.Width  'W
                ' Looks up a one-dimensional price by width in the named table of the current
                ' price book. Example: iSeriesID = 19, iGAI = 2, iGPI = 2, typical pattern True
                ' and a unit width of 48 reach this line, and the lookup is "Panel SL Wide Sash
                ' Grills Rect Geo Border" at 48. The table name must match the stored table
                ' exactly.
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Border", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                ' The lookup result is assigned to "Grille Price" outright rather than added to
                ' it.
                winPMC.SetPriceModValue("Grille Price", iPrice)

                ' Records the assignment with the "=" operator and the price in both value
                ' positions. The number 78128 differs in each branch (78128 through 78136 here),
                ' so each history entry shows which branch produced it.
                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78128, iPrice, False)
            End If
        End If

        ' Same pairing as above with iGPI = 1, which selects the "Std" table for iGAI 1 or 2.
        If gaProps.iGAI = 1 AndAlso winProps.iGPI = 1 OrElse _
           gaProps.iGAI = 2 AndAlso winProps.iGPI = 1 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Std", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78129, iPrice, False)
            End If
        End If

        ' iGPI = 5 selects the "Valencia" table. Across every iGAI group, iGPI 2, 1 and 5 map to
        ' Border, Std/STD and Valencia tables in that order.
        If gaProps.iGAI = 1 AndAlso winProps.iGPI = 5 OrElse _
           gaProps.iGAI = 2 AndAlso winProps.iGPI = 5 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Valencia", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78130, iPrice, False)
            End If
        End If

        ' From here on, iGAI 3 and iGAI 4 each get their own tables rather than sharing them as 1
        ' and 2 do. iGAI 3 reads the "Geo 1 po" tables.
        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 2 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po Border", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78131, iPrice, False)
            End If

        End If

        ' iGAI 3 with iGPI 1; the table name uses upper-case "STD", which must match the stored
        ' table name as written.
        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 1 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po STD", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78132, iPrice, False)
            End If

        End If

        ' iGAI 3 with iGPI 5 reads the Valencia variant of the "Geo 1 po" tables.
        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 5 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po Valencia", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78133, iPrice, False)
            End If

        End If

        ' iGAI 4 reads the "Slimline" tables, with the same Border, STD and Valencia split by
        ' iGPI.
        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 2 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline Border", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78134, iPrice, False)
            End If

        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 1 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline STD", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78135, iPrice, False)
            End If

        End If

        ' Last branch; after it the method simply ends, whether or not any branch matched.
        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 5 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline Valencia", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78136, iPrice, False)
            End If

        End If


    End Sub '   PriceModGeneratePriceMods_PB9_R77174


    '   ==========================================================
    ' <summary>
    '   R77175 Generate alum sliding patio 2 grilles
    '   06-02-17 version 1.0.592
    '   12/30/2020  change "Panel Ren S2 Grills Rect Geo Border" lookup to "Panel SL Ren S2 Grills Rect Geo Border"
    ' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77175(ByVal wsProps As WindowSetInfo_PB9, _
                                            ByVal winProps As WindowInfo_PB9, _
                                            ByVal gaProps As GrilleAppInfo_PB9, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)
        ' Same roles as in GeneratePriceMods_PB9_R77174: price result, width and lookup status.
        Dim iPrice As Single
        Dim fMult As Single
        Dim eReturnCode As PricingReturnCodes

        ' Mirrors GeneratePriceMods_PB9_R77174 branch for branch. Only the table names, which use
        ' "Ren S2" instead of "Wide Sash", and the history numbers 78137 through 78145 differ.
        If gaProps.iGAI = 1 AndAlso winProps.iGPI = 2 OrElse _
           gaProps.iGAI = 2 AndAlso winProps.iGPI = 2 Then
            ' Same cached-condition guard as the sibling method; the flag and result live on
            ' winProps.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                ' Example: iSeriesID = 4, iGAI = 1, iGPI = 2, typical pattern True and a width of
                ' 72 look up "Panel SL Ren S2 Grills Rect Geo Border" at 72 and assign the result
                ' to "Grille Price".
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo Border", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                ' History number 78137 starts this method's range and continues where the sibling
                ' method's range stopped.
                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78137, iPrice, False)
            End If
        End If

        ' iGPI 1 for iGAI 1 or 2 selects the "Rect Geo STD" table.
        If gaProps.iGAI = 1 AndAlso winProps.iGPI = 1 OrElse _
           gaProps.iGAI = 2 AndAlso winProps.iGPI = 1 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo STD", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78138, iPrice, False)
            End If
        End If

        ' iGPI 5 for iGAI 1 or 2 selects the "Rect Geo Valencia" table.
        If gaProps.iGAI = 1 AndAlso winProps.iGPI = 5 OrElse _
           gaProps.iGAI = 2 AndAlso winProps.iGPI = 5 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo Valencia", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78139, iPrice, False)
            End If
        End If

        ' iGAI 3 here reads tables spelled "Geo 1po", without the space used in the sibling
        ' method. The strings must stay exactly as the stored table names are spelled.
        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 2 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                ' Width-only lookup, as in every branch; the "0" and 0 arguments are passed
                ' unchanged throughout.
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po Border", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78140, iPrice, False)
            End If
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 1 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po STD", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78141, iPrice, False)
            End If
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 5 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po Valencia", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78142, iPrice, False)
            End If
        End If

        ' iGAI 4 reads the "Ren S2 Grills Slimline" tables, split by iGPI into Border, STD and
        ' Valencia.
        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 2 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline Border", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78143, iPrice, False)
            End If
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 1 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline STD", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78144, iPrice, False)
            End If
        End If

        ' Final pair in the grid. An iGAI outside 1 to 4 or an iGPI outside 1, 2 and 5 matches
        ' none of the nine branches in either method.
        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 5 Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = _
                    CustomCondition("IsTypicalGrillePattern", _
                                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fMult = winPMC.ContainingUnit.Width  'W
                iPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline Valencia", "0", fMult, 0, eReturnCode, m_iPriceBookID)
                winPMC.SetPriceModValue("Grille Price", iPrice)

                ' As in every branch, the history entry is written only after the price mod has
                ' been set, so the two stay in step.
                AddPricingHistory("Grille Price", iPrice, iUnit, -1, -1, -1, "=", 78145, iPrice, False)
            End If
        End If


    End Sub '   PriceModGeneratePriceMods_PB9_R77175

#End Region

#End Region

#End Region

End Class
