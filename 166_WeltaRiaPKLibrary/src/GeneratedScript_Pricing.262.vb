Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Script Class 281"
    ''' <summary>
    ''' Script Class Number: 2444
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77149(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method picks one price set by iGAI. Values 1 or 2 go to R77859, 4 goes to
        ' R77860 and 3 goes to R77861. None of the called methods changes gaProps, so iGAI is
        ' the same at each test and at most one call runs. A value outside 1 to 4 sets no
        ' grille price. Example: iGAI 2 with iGPI 2 reaches R77859 and sets "Grille Price" to
        ' 294 under history number 79096.
        If (gaProps.iGAI = 2 OrElse gaProps.iGAI = 1) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=7 Circle Lite
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| HALF
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77859(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Here iGAI 4 leads to prices 544, 453 and 120, and iGAI 3 below leads to 485, 404 and
        ' 108. The value-to-method mapping differs between dispatchers, so check the target's
        ' prices before changing a test.
        If (gaProps.iGAI = 4) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| HALF
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77860(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The three If blocks are independent rather than ElseIf. That is correct only because
        ' the tested values 1 to 4 each appear once; a repeated value would call two methods,
        ' and the later one would set the price last.
        If (gaProps.iGAI = 3) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77861(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Script Class Number: 2445
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77859(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The grille price here depends on winProps.iGPI alone. No width, height or thickness
        ' is read, despite the grid limits listed in the rule text. iGPI 1, 2 and 5 give 353,
        ' 294 and 78. Any other iGPI leaves the method without setting a price or writing
        ' history.
        Dim fltAnswer As Single

        ' iGPI holds one value, so at most one of the three blocks writes a price. Reordering
        ' the blocks changes nothing.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=7 Circle Lite
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 18
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| HALF
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            ' fltAnswer is reset and then the constant added, giving exactly 353. Single
            ' stores whole numbers this small exactly, so the mod and the history both receive
            ' 353 with no rounding.
            fltAnswer += 353  '$ Add: Lookup Result !! CENTER 1X7.25 Grille Unit: Projected Square Feet Up to 63.00 inches !! 140
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            ' The price is passed twice, as the value and as the last argument. Block numbers
            ' in the grille methods run from 79095 to 79121 without repeats.
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79095, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=7 Circle Lite
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 18
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| HALF
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 294  '$ Add: Lookup Result !! CENTER 1X7.25 Grille Unit: Projected Square Feet Up to 50.25 inches !! 139
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79096, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=7 Circle Lite
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 18
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| HALF
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 78  '$ Add: Lookup Result !! CENTER 1X7.25 Grille Unit: Projected Square Feet Up to 14.00 inches !! 141
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79097, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2446
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77860(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 544, 453 and 120. Other values set
        ' nothing.
        Dim fltAnswer As Single

        ' At most one block runs per call, because the three tests are on distinct values of
        ' the same field.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| HALF
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 544  '$ Add: Lookup Result !! CENTER 2X2 Grille Unit: Projected Square Feet Up to 63.00 inches !! 146
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            ' Numbers 79101 to 79103 follow the iGPI order 1, 2, 5 in this method.
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79101, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| HALF
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 453  '$ Add: Lookup Result !! CENTER 2X2 Grille Unit: Projected Square Feet Up to 49.00 inches !! 145
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79102, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| HALF
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 120  '$ Add: Lookup Result !! CENTER 2X2 Grille Unit: Projected Square Feet Up to 12.25 inches !! 147
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79103, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2447
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77861(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 485, 404 and 108. Other values set
        ' nothing.
        Dim fltAnswer As Single

        ' As in the other grille methods, only one of the three blocks can match, and an
        ' unmatched iGPI leaves "Grille Price" untouched here.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 485  '$ Add: Lookup Result !! CENTER 1x3.5 Grille Unit: Projected Square Feet Up to 63.00 inches !! 142
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            ' Numbers 79098 to 79100 sit between those of R77859 and R77860. They follow call
            ' order, not numeric order of method names.
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79098, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 404  '$ Add: Lookup Result !! CENTER 1x3.5 Grille Unit: Projected Square Feet Up to 49.00 inches !! 143
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79099, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Oriel Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Oriel Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $1 ----------
            fltAnswer = 0
            fltAnswer += 108  '$ Add: Lookup Result !! CENTER 1x3.5 Grille Unit: Projected Square Feet Up to 12.25 inches !! 144
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79100, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2448
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77150(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method uses the same iGAI tests as R77151 but calls R77862, R77863 and R77864.
        ' Value 3 goes to R77863 and 4 goes to R77864. iGAI is never changed by the callees,
        ' so at most one call runs, and values outside 1 to 4 price nothing.
        If (gaProps.iGAI = 1 OrElse gaProps.iGAI = 2) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|     Grille Thickness=PB9_GTE_00
            '|	AND
            '|       Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77862(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' iGAI 3 gives 728, 608 or 162 depending on iGPI 1, 2 or 5. The same iGAI through
        ' R77151 gives 970, 809 or 216.
        If (gaProps.iGAI = 3) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77863(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' iGAI 4 gives the highest set in this family: 816, 681 or 181.
        If (gaProps.iGAI = 4) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77864(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Script Class Number: 2449
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77862(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 529, 441 and 118. The thickness
        ' and grid limits in the rule text are not tested here.
        Dim fltAnswer As Single

        ' Only one block can run per call. Any iGPI other than 1, 2 or 5 sets no price.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillThickness=PB9_GTE_00
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 529  '$ Add: Lookup Result !! PRAIRIE CENTER 5/8X7.25 Grille Unit: Projected Square Feet Up to 63.00 inches !! 81
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79104, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillThickness=PB9_GTE_00
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 441  '$ Add: Lookup Result !! PRAIRIE CENTER 5/8X7.25 Grille Unit: Projected Square Feet Up to 49.00 inches !! 80
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79105, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillThickness=PB9_GTE_00
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            ' The iGPI 5 price, 118, is the lowest of the three in this method.
            fltAnswer += 118  '$ Add: Lookup Result !! PRAIRIE CENTER 5/8X7.25 Grille Unit: Projected Square Feet Up to 12.25 inches !! 79
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79106, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2450
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77863(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 728, 608 and 162. Other values set
        ' nothing.
        Dim fltAnswer As Single

        ' Only one of the three blocks can match a given iGPI.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 728  '$ Add: Lookup Result !! PRAIRIE 1X3.5 Grille Unit: Projected Square Feet Up to 63.00 inches !! 83
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79107, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 608  '$ Add: Lookup Result !! PRAIRIE 1X3.5 Grille Unit: Projected Square Feet Up to 49.00 inches !! 84
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79108, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 162  '$ Add: Lookup Result !! PRAIRIE 1X3.5 Grille Unit: Projected Square Feet Up to 12.25 inches !! 85
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79109, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2451
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77864(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 816, 681 and 181. The outside
        ' width named in the rule text is not read here.
        Dim fltAnswer As Single

        ' Only one of the three blocks can match. An unmatched iGPI writes neither the mod nor
        ' history.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|3 1/2|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 816  '$ Add: Lookup Result !! PRAIRIE 1X3.5 Grille Unit: Projected Square Feet Up to 63.00 inches !! 87
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79110, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|3 1/2|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 681  '$ Add: Lookup Result !! PRAIRIE 1X3.5 Grille Unit: Projected Square Feet Up to 49.00 inches !! 88
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79111, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|3 1/2|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 181  '$ Add: Lookup Result !! PRAIRIE 1X3.5 Grille Unit: Projected Square Feet Up to 12.25 inches !! 89
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79112, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2452
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77151(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The iGAI tests match R77150 exactly, but the targets are R77865, R77866 and R77867
        ' with higher prices. Example: iGAI 1 with iGPI 1 gives 706 here against 529 through
        ' R77150.
        If (gaProps.iGAI = 1 OrElse gaProps.iGAI = 2) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|     Grille Thickness=PB9_GTE_00
            '|	AND
            '|       Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77865(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' iGAI 3 gives 970, 809 or 216 for iGPI 1, 2 or 5.
        If (gaProps.iGAI = 3) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77866(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' iGAI 4 gives 1088, 907 or 240 for iGPI 1, 2 or 5.
        If (gaProps.iGAI = 4) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GrillePatternAnswer=|Unknown|
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '--------- IL 125 BOM: $1 ----------
            GeneratePriceMods_PB9_R77867(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Script Class Number: 2453
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77865(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 706, 588 and 157. The thickness
        ' and grid limits in the rule text are not tested.
        Dim fltAnswer As Single

        ' Only one block can run per call, because iGPI cannot equal two of 1, 2 and 5 at
        ' once.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillThickness=PB9_GTE_00
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 706  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 63.00 inches !! 93
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79113, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillThickness=PB9_GTE_00
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 588  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 49.00 inches !! 94
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79114, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=3 2 Vertical Rectangle Lites
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillThickness=PB9_GTE_00
            '|	  AND
            '|	    Grid Width (feet) <= 8
            '|	  AND
            '|      Grid Height (feet) <= 10
            '|  OR
            '|     Grille Application Method=4 3 Square Split Lite |-| FULL
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 157  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 12.25 inches !! 95
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79115, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2454
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77866(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 970, 809 and 216. The outside
        ' width in the rule text is not read.
        Dim fltAnswer As Single

        ' Only one of the three blocks can match. Any other iGPI leaves "Grille Price" unset
        ' by this method.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|7/8|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 970  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 63.00 inches !! 97
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79116, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|7/8|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 809  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 49.00 inches !! 98
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79117, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=5 3 Rectangle Split Lite |-| FULL
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|7/8|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 216  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 12.25 inches !! 99
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79118, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2455
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77867(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method prices on iGPI alone: 1, 2 and 5 give 1088, 907 and 240, the highest
        ' grille prices in this region.
        Dim fltAnswer As Single

        ' Only one block can run per call. The last block sets number 79121, the highest
        ' grille history number shown.
        If (winProps.iGPI = 1) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|7/8|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            ' At 1088 the result passes 1000 but stays a whole number well within the exact
            ' range of Single, so no rounding reaches the history.
            fltAnswer += 1088  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 63.00 inches !! 101
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79119, fltAnswer)

        End If


        If (winProps.iGPI = 2) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|7/8|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 907  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 49.00 inches !! 102
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79120, fltAnswer)

        End If


        If (winProps.iGPI = 5) Then              '2  ' Type Of Grille Pattern equals Prairie...Membrane Standard
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   GRILLS_Type_Of_Grill_Pattern=2
            '|	AND
            '|   If (GrillePatternAnswer=|Unknown|,“12h Rectangular Light ~ Prairie Muntin”)
            '|	AND
            '|   GrillePatternAnswer=|Prairie Muntin|
            '|  OR
            '|     Grille Application Method=6 3 Rectangle Split Lite |-| THIRD
            '|	AND
            '|       GRILLS_Type_Of_Grill_Pattern=2
            '|	  AND
            '|	    GrillSizeODWIDTH=|7/8|
            '--------- IL 125 BOM: $2.12 ----------
            fltAnswer = 0
            fltAnswer += 240  '$ Add: Lookup Result !! PRAIRIE CENTER 7/8X7.25 Grille Unit: Projected Square Feet Up to 12.25 inches !! 103
            winPMC.SetPriceModValue("Grille Price", fltAnswer)
            AddPricingHistory("Grille Price", fltAnswer, iUnit, , , , "=", 79121, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2456
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77263(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The extension sizes listed in the rule text are never tested in this method. Only
        ' side count, interior material and question visibility are checked. R77264 uses the
        ' same four conditions and differs only in the table names it looks up.
        Dim fltAnswer As Single

        ' Each test checks the answer text and also IsVisible on that answer's question. An
        ' answer stored on a hidden question therefore never prices an extension. AndAlso
        ' stops at the first false part, so IsVisible is only called once the answer text
        ' matches.
        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 3 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=PVC Inside
            '|	  AND
            '|	Interior Jamb Extension Size="8 1-2 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-2 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 1-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-4 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-4 (3 Sides)"
            '--------- IL 125 BOM: $28 ----------
            fltAnswer = 0
            ' Width is the only dimension passed to the lookup, and it is the ContainingUnit
            ' width. Height plays no part: two units 48 wide with different heights get the
            ' same extension price from the same table.
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            ' The lookup result replaces fltAnswer outright, so the zero set above never adds
            ' into it. The stored and logged price is whatever LookupPricingDim returns for
            ' this width. The "0" argument and m_iPriceBookID are the same in all eight
            ' lookups of R77263 and R77264.
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 PVC 3 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 8 1/2 Sliders !! 22
            ' All eight blocks in R77263 and R77264 write the mod name "Interior Frame
            ' Extension". Anything reading this price must use that exact string.
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            ' Each block logs under its own number: 78061 to 78064 here and 78781 to 78784 in
            ' R77264. No two of the blocks shown share a number. The looked-up value is passed
            ' twice, as the value and again as the last argument.
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78061, fltAnswer)

        End If


        ' The four blocks cover each pairing of "Applied 3 Sides" or "Applied 4 Sides" with
        ' "PVC Capped Inside" or "Wood Inside". An answer can equal only one of each pair, so
        ' at most one lookup runs per call. Any other answer text, or a hidden question,
        ' leaves the mod unset.
        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 3 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=Wood
            '|	  AND
            '|	Interior Jamb Extension Size="8 1-2 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-2 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 1-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-8 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-4 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-4 (3 Sides)"
            '--------- IL 125 BOM: $28 ----------
            fltAnswer = 0
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 Wood 3 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 8 1/2 Sliders !! 22
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78062, fltAnswer)

        End If


        ' The 4-sides blocks use the same width key and differ only in table name. For
        ' example, "Applied 4 Sides" with "PVC Capped Inside" reads "Slider 2Plus2 Int Ext 8
        ' 1-2 or 9 1-2 PVC 4 Sides".
        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 4 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=PVC Inside
            '|	  AND
            '|	Interior Jamb Extension Size="8 1-2 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-2 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 1-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-4 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-4 (4 Sides)"
            '--------- IL 125 BOM: $30 ----------
            fltAnswer = 0
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 PVC 4 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 8 1/2 Sliders !! 93
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78063, fltAnswer)

        End If


        ' Material is matched on the exact strings "Wood Inside" and "PVC Capped Inside".
        ' Another spelling of the answer matches none of the four blocks.
        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 4 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=Wood
            '|	  AND
            '|	Interior Jamb Extension Size="8 1-2 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-2 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 1-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 1-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-8 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="8 3-4 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="9 3-4 (4 Sides)"
            '--------- IL 125 BOM: $30 ----------
            fltAnswer = 0
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 Wood 4 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 8 1/2 Sliders !! 93
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78064, fltAnswer)

        End If

    End Sub

    ''' <summary>
    ''' Script Class Number: 2457
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77264(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R77264 has the same structure as R77263 but reads the "10 or 10 1-4" tables. For
        ' example, "Applied 4 Sides" with "Wood Inside" reads "Slider 2Plus2 Int Ext 10 or 10
        ' 1-4 Wood 4 Sides" at the unit width and logs the result under 78784.
        Dim fltAnswer As Single

        ' As in R77263, an answer counts only while its question is visible. At most one of
        ' the four blocks can match.
        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 3 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=PVC Inside
            '|	  AND
            '|	Interior Jamb Extension Size="10 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="10 1-4 (3 Sides)"
            '--------- IL 125 BOM: $28 ----------
            fltAnswer = 0
            ' The key is again the ContainingUnit width only, so height never changes this
            ' price.
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            ' The assignment overwrites the zero above, so the stored value is exactly the
            ' table result for this width.
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 PVC 3 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 10 or 10 1/4 Sliders !! 73
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            ' The numbers 78781 to 78784 are distinct from those in R77263. Entries from the
            ' two size families can therefore be told apart in the history.
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78781, fltAnswer)

        End If


        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 3 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=Wood
            '|	  AND
            '|	Interior Jamb Extension Size="10 (3 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="10 1-4 (3 Sides)"
            '--------- IL 125 BOM: $28 ----------
            fltAnswer = 0
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 Wood 3 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 10 or 10 1/4 Sliders !! 73
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78782, fltAnswer)

        End If


        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 4 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=PVC Inside
            '|	  AND
            '|	Interior Jamb Extension Size="10 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="10 1-4 (4 Sides)"
            '--------- IL 125 BOM: $30 ----------
            fltAnswer = 0
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 PVC 4 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 10 or 10 1/4 Sliders !! 113
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78783, fltAnswer)

        End If


        If (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            '-------------------------------------------------------------------------
            '| In a Scripted Price Mod Set:
            '|   Interior Jamb Extension Application Method=Applied 4 Sides
            '|	  AND
            '|     Interior Jamb Extension Material=Wood
            '|	  AND
            '|	Interior Jamb Extension Size="10 (4 Sides)"
            '|  OR
            '|	Interior Jamb Extension Size="10 1-4 (4 Sides)"
            '--------- IL 125 BOM: $30 ----------
            fltAnswer = 0
            Dim PricingDim As Single = winPMC.ContainingUnit.Width
            fltAnswer = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 Wood 4 Sides", "0", PricingDim, , , m_iPriceBookID)  '$ Add: Lookup Result !! 10 or 10 1/4 Sliders !! 113
            winPMC.SetPriceModValue("Interior Frame Extension", fltAnswer)
            AddPricingHistory("Interior Frame Extension", fltAnswer, iUnit, , , , "=", 78784, fltAnswer)

        End If

    End Sub

#End Region 'Script Class 281


End Class
