' Sets window price modifiers for transom glass options: a fixed starting value first, then a
' value looked up by frame width in a table chosen by height band. Each of the first four routines
' writes one named modifier ("Glue Chip Glass", "Pinhead Glass", "Sandblast Glass", "Triple
' Thermo"). The last routine only hands off to another routine per band. Every routine tests the
' same four height conditions, and each condition result is cached on the WindowInfo_PB7 object
' through a flag pair. So the first routine run for a window evaluates each condition, and later
' routines reuse those stored results.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports PK35.DB.ParadigmPlus.DataAccess

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    '<<<<<<<<<< WARNING - DO not place actual code after this point as any modifications will not be saved. >>>>>>>>>>

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63256 _
            (ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        'Glue Chip Glass
        'Add Glue Chip Glass: MULTIPLE X Rect Glue Chip -- Set Glue Chip -- FORMULA

        Dim bTrak As Boolean
        ' TrakIt is called with a label for this price line before any pricing work. Its return
        ' value is kept in bTrak and is not read again in this routine.
        bTrak = TrakIt("Price Line: 64256")
        ' dPrice and gdPrice are Single. With Option Strict Off, the Double literals assigned
        ' below narrow to Single without a cast.
        Dim dPrice As Single
        Dim gdPrice As Single
        ' The condition is the constant True, so this default block runs on every call and before
        ' any height band is checked.
        If True Then
            dPrice = 0.0#
            ' 0 + 999999 gives 999999, which is below 2^24 and so exact in Single. If none of the
            ' four height conditions below is true, this remains the last value passed to
            ' SetPriceModValue for "Glue Chip Glass".
            dPrice = dPrice + 999999.0!

            ' gdPrice copies dPrice at each step and is passed as the last argument of
            ' AddPricingHistory, next to dPrice itself.
            gdPrice = dPrice
            ' Each matching band below calls SetPriceModValue again with the same name. Because
            ' the bands run in ascending order, the last matching band makes the last call.
            winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
            ' One history entry is added per write, with "=" and a number unique to that step
            ' (64169 here, 64170 to 64173 for the bands). The trail therefore shows the default
            ' and then each band that matched, in order.
            AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64169, gdPrice)
        End If
        'height >= 10 and height <= 12.99
        If winProps.CFNotSet_isTopliteHeight101299 Then
            ' The condition is evaluated only while the CFNotSet flag is still true, and the
            ' result is stored on winProps. All five routines here read the same field for a given
            ' window. Whichever runs first pays for CustomCondition, and the rest reuse the stored
            ' Boolean.
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' The flag is cleared only after the result is stored. Removing this line would make
            ' CustomCondition run again on every pass through any of these routines.
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            'Add Width: BGP=Transom Rect Glue Chip LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Glue Chip -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' Width comes in as the x value, and y is always 0 with row key "0". The height band
            ' is expressed by which table is named ("Transom Rect Glue Chip" here, then H12, H20,
            ' H28), not by the y argument. The optional fifth argument is left out.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Glue Chip", "0", dPrice, 0.0!, , m_iPriceBookID)
            ' Example: with only the 13 to 19.99 condition true and a width of 30, this block is
            ' skipped. The H12 block then looks up x=30, y=0, and its result replaces the 999999
            ' default in the final SetPriceModValue call.
            gdPrice = dPrice
            winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
            ' Entries from every matching band are recorded, even when a later band writes again.
            AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64170, gdPrice)
        End If
        'height > 12.99 and height <= 19.99
        If winProps.CFNotSet_isTopliteHeight131999 Then
            ' Each band has its own CF/CFNotSet pair, so evaluating one band never marks another
            ' as evaluated. The string passed to CustomCondition is used exactly as written.
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        ' The bands are tested with independent If blocks, not ElseIf. If two conditions are both
        ' true, both lookups run and both history entries are added.
        If winProps.CF_isTopliteHeight131999 Then
            'Add Width: BGP=Transom Rect Glue Chip H12 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Glue Chip -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' Same width value as the previous band, but the table name carries the "H12" suffix.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Glue Chip H12", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
            ' The history number steps by one per band, after the default's 64169.
            AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64171, gdPrice)
        End If
        'height > 19.99 and height <= 27.99
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' When a routine for this window has already run, the flag is false and this
            ' assignment is skipped.
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            'Add Width: BGP=Transom Rect Glue Chip H20 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Glue Chip -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The H20 table gets the same x=width, y=0 arguments as the other bands.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Glue Chip H20", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
            AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64172, gdPrice)
        End If
        'height > 27.99 and height <= 36
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Last of the four bands. Its flag pair is separate from the other three.
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            'Add Width: BGP=Transom Rect Glue Chip H28 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Glue Chip -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The H28 table is consulted only when the 28|36 condition is true. Otherwise the
            ' value from an earlier band, or the default, stands.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Glue Chip H28", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
            ' When this band matches, this is the final write for "Glue Chip Glass" in this
            ' routine.
            AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64173, gdPrice)
        End If
    End Sub

    ''' <summary>
    ''' Writes "Pinhead Glass" with the same default-then-bands sequence, using the "Transom Rect
    ''' Pinhead" tables. When an earlier routine has already run for the same window, all four
    ''' conditions are cached and only the lookups and writes happen.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63257 _
            (ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        'Pinhead Glass
        'Add Pinhead Glass: MULTIPLE X Rect Pinhead -- Set Pinhead -- FORMULA

        Dim bTrak As Boolean
        ' A different TrakIt label from the other routines, so each routine's tracking call can be
        ' told apart.
        bTrak = TrakIt("Price Line: 64257")
        Dim dPrice As Single
        Dim gdPrice As Single
        If True Then
            dPrice = 0.0#
            ' The same 999999 default as the other glass routines, written under this routine's
            ' own modifier name.
            dPrice = dPrice + 999999.0!

            gdPrice = dPrice
            winPMC.SetPriceModValue("Pinhead Glass", dPrice)
            ' The history number for this default is 64209, and the bands use 64210 to 64213.
            AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64209, gdPrice)
        End If
        'height >= 10 and height <= 12.99
        If winProps.CFNotSet_isTopliteHeight101299 Then
            ' For a window already handled by the "Glue Chip Glass" routine, this branch is
            ' skipped and the stored result is reused.
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            'Add Width: BGP=Transom Rect Pinhead LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Pinhead -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The base table, with no height suffix, covers the lowest band.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Pinhead", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Pinhead Glass", dPrice)
            AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64210, gdPrice)
        End If
        'height > 12.99 and height <= 19.99
        If winProps.CFNotSet_isTopliteHeight131999 Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            'Add Width: BGP=Transom Rect Pinhead H12 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Pinhead -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' Same width argument as every lookup here. Only the table name changes with the band.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Pinhead H12", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Pinhead Glass", dPrice)
            AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64211, gdPrice)
        End If
        'height > 19.99 and height <= 27.99
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            'Add Width: BGP=Transom Rect Pinhead H20 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Pinhead -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The H20 table for the 20|27.99 band.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Pinhead H20", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Pinhead Glass", dPrice)
            AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64212, gdPrice)
        End If
        'height > 27.99 and height <= 36
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            'Add Width: BGP=Transom Rect Pinhead H28 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Pinhead -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The H28 table. If it matches, this is the final write for "Pinhead Glass".
            dPrice = DataAccess.LookupPricingDim("Transom Rect Pinhead H28", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Pinhead Glass", dPrice)
            AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64213, gdPrice)
        End If
    End Sub

    ''' <summary>
    ''' Writes "Sandblast Glass" from the "Transom Rect Sandblast" tables in the same pattern. Its
    ''' default history number is 64159 and its bands use 64160 to 64163.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63258 _
            (ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        'Sandblast Glass
        'Add Sandblast Glass: MULTIPLE X Rect Sandblast -- Set Sandblast -- FORMULA

        Dim bTrak As Boolean
        ' Tracking label for the sandblast line.
        bTrak = TrakIt("Price Line: 64258")
        Dim dPrice As Single
        Dim gdPrice As Single
        If True Then
            dPrice = 0.0#
            ' If no band condition holds, 999999 is the value left set for "Sandblast Glass".
            dPrice = dPrice + 999999.0!

            gdPrice = dPrice
            winPMC.SetPriceModValue("Sandblast Glass", dPrice)
            AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64159, gdPrice)
        End If
        'height >= 10 and height <= 12.99
        If winProps.CFNotSet_isTopliteHeight101299 Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            'Add Width: BGP=Transom Rect Sandblast LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Sandblast -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' Width is computed afresh in each matching band rather than once per routine. If two
            ' bands match, the width calculation runs twice.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Sandblast", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Sandblast Glass", dPrice)
            AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64160, gdPrice)
        End If
        'height > 12.99 and height <= 19.99
        If winProps.CFNotSet_isTopliteHeight131999 Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            'Add Width: BGP=Transom Rect Sandblast H12 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Sandblast -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' H12 table for the second band.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Sandblast H12", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Sandblast Glass", dPrice)
            AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64161, gdPrice)
        End If
        'height > 19.99 and height <= 27.99
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            'Add Width: BGP=Transom Rect Sandblast H20 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Sandblast -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' H20 table for the third band.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Sandblast H20", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Sandblast Glass", dPrice)
            AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64162, gdPrice)
        End If
        'height > 27.99 and height <= 36
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            'Add Width: BGP=Transom Rect Sandblast H28 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Sandblast -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' H28 table for the fourth band.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Sandblast H28", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Sandblast Glass", dPrice)
            ' Final possible write for this modifier in this routine.
            AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64163, gdPrice)
        End If
    End Sub

    ''' <summary>
    ''' Writes the modifier named "Triple Thermo" but reads tables named "Transom Rect Triple LowE".
    ''' A search on one name will not find the other. The history numbers run from 64281 for the
    ''' default to 64285 for the top band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63259 _
            (ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        'Triple Thermo
        'Add Triple Thermo: MULTIPLE X Rect Triple LowE -- Set Triple LowE -- FORMULA

        Dim bTrak As Boolean
        ' Tracking label for the triple-glazing line.
        bTrak = TrakIt("Price Line: 64259")
        Dim dPrice As Single
        Dim gdPrice As Single
        If True Then
            dPrice = 0.0#
            ' The same 999999 starting value as the other three glass routines.
            dPrice = dPrice + 999999.0!

            gdPrice = dPrice
            winPMC.SetPriceModValue("Triple Thermo", dPrice)
            AddPricingHistory("Triple Thermo", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64281, gdPrice)
        End If
        'height >= 10 and height <= 12.99
        If winProps.CFNotSet_isTopliteHeight101299 Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            'Add Width: BGP=Transom Rect Triple LowE LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Triple LowE -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The lowest band reads the unsuffixed "Triple LowE" table by width.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Triple LowE", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Triple Thermo", dPrice)
            AddPricingHistory("Triple Thermo", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64282, gdPrice)
        End If
        'height > 12.99 and height <= 19.99
        If winProps.CFNotSet_isTopliteHeight131999 Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            'Add Width: BGP=Transom Rect Triple LowE H12 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Triple LowE -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The second band reads the H12 table with the same arguments.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Triple LowE H12", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Triple Thermo", dPrice)
            AddPricingHistory("Triple Thermo", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64283, gdPrice)
        End If
        'height > 19.99 and height <= 27.99
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            'Add Width: BGP=Transom Rect Triple LowE H20 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Triple LowE -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The third band reads the H20 table.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Triple LowE H20", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Triple Thermo", dPrice)
            AddPricingHistory("Triple Thermo", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64284, gdPrice)
        End If
        'height > 27.99 and height <= 36
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            'Add Width: BGP=Transom Rect Triple LowE H28 LookupPricingDim BGP=MULTIPLE yr=0 x=( Width ) y=( 0 ) -- Set Triple LowE -- LOOKUP
            dPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.OverallDimensions1, RoundingDirections.RoundUp, 0.01, RoundingDirections.RoundNone, 0.01, "Frame Width")
            ' The fourth band reads the H28 table, and its result is the last write when this
            ' condition is true.
            dPrice = DataAccess.LookupPricingDim("Transom Rect Triple LowE H28", "0", dPrice, 0.0!, , m_iPriceBookID)
            gdPrice = dPrice
            winPMC.SetPriceModValue("Triple Thermo", dPrice)
            AddPricingHistory("Triple Thermo", dPrice, iUnit, -1.0#, -1, -1.0#, "=", 64285, gdPrice)
        End If
    End Sub

    ''' <summary>
    ''' Writes no default and no modifier of its own. For each true height condition, it calls a
    ''' matching routine (R66073 to R66076) with all five parameters passed through unchanged. It
    ''' shares the same cached condition fields, so it triggers CustomCondition only for bands no
    ''' earlier routine has evaluated.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66043 _
            (ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        'height >= 10 and height <= 12.99
        If winProps.CFNotSet_isTopliteHeight101299 Then
            ' This evaluates the lowest band here only if no other routine has done so for this
            ' window.
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            ' The lowest band hands off to GeneratePriceMods_PB7_R66073. Any pricing for this band
            ' happens inside that routine.
            GeneratePriceMods_PB7_R66073(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'height > 12.99 and height <= 19.99
        If winProps.CFNotSet_isTopliteHeight131999 Then
            ' Second band condition, cached the same way as in the glass routines.
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            ' The second band hands off to GeneratePriceMods_PB7_R66074. Because the checks use
            ' separate If blocks, it can run in addition to the R66073 call.
            GeneratePriceMods_PB7_R66074(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'height > 19.99 and height <= 27.99
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            ' The third band hands off to GeneratePriceMods_PB7_R66075.
            GeneratePriceMods_PB7_R66075(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'height > 27.99 and height <= 36
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' The fourth band's flag pair is shared with the four glass routines above.
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            ' The fourth band hands off to GeneratePriceMods_PB7_R66076. If no band is true, this
            ' routine makes no calls and changes nothing beyond the cached condition fields.
            GeneratePriceMods_PB7_R66076(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
