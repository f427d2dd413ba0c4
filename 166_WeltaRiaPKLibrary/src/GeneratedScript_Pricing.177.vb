' Prices PB7 transom windows by turning the answers held on a WindowInfo_PB7 into named price
' modifiers on a PriceModContainer. Each of the two parent rule methods first sets "Base Price"
' from a width-keyed table, which it picks with a jamb-range custom condition. It then tests the
' glazing answers and calls one child method for each matching glass option. Each child writes its
' modifier twice under one name, first the constant 999998 and then a width-keyed lookup, and logs
' both writes through AddPricingHistory. The jamb condition results are stored on winProps behind
' CFNotSet flags, so both parents reuse one evaluation per window object.
Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing


#Region " GeneratePriceMods Methods "


#Region " PB7 "

#Region " PB7 Room "

#Region " Window "

#Region " Fixed "


    ''' <summary>
    ''' Extended-arch transom rule: sets Base Price from the "Transom Extended Arch" tables, then
    ''' dispatches glass children R63228 to R63234. The glass tests are not nested inside the jamb
    ''' tests, so glass modifiers are added even when neither jamb condition holds and no Base Price
    ''' is written here. The five glazing-type tests compare one Q65 answer with five different
    ''' literals, so at most one of them matches per call. Each one also requires question 65 to be
    ''' visible. wsProps and gaProps are not read here; they are only passed on to the children.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62929(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Rule Folder: Pricing Layout Code
        'Rule Folder: Folder for Rules regarding Transom 5.5
        Dim dBasePrice As Single
        ' dBasePriceHA mirrors dBasePrice at each step and is handed to AddPricingHistory as its
        ' last argument.
        Dim dBasePriceHA As Single
        'Rule: New Transom Extended Arch Base Price
        If winProps.CFNotSet_isTopliteJamb55925 Then
            ' The condition string is passed to CustomCondition with the container and price book
            ' ID. The result is stored on winProps so the ellipse rule R62930, which reads the
            ' same fields, can reuse it.
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            ' Clearing the NotSet flag only after the result is stored is what makes this block
            ' run once per winProps; with the flag left True the condition would be evaluated
            ' again on every call.
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If

        ' The two jamb ranges are tested separately with no Else, so if both conditions were true
        ' the 9-12 lookup below would run after this one and be the later Base Price write.
        If winProps.CF_isTopliteJamb55925 Then

            Dim lMatchLookup As Single

            ' The match value is the width of the unit that holds this container, not a value from
            ' winProps; for a unit 36 wide, 36 is the value passed to the lookup.
            lMatchLookup = winPMC.ContainingUnit.Width
            ' The second key "0" and the fourth argument 0 are fixed, the fifth argument is left
            ' at its default, and this instance's price book ID is passed last.
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch 5-9", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            ' Modifier and history entry share the name "Base Price"; history number 64110 tells
            ' this entry apart from the 9-12 one, which logs 64111.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, , , , , 64110, dBasePriceHA)


        End If


        'Rule Folder: Folder for Rules regarding Transom 9.625
        'Rule: New Transom Extended Arch Base Price
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            ' Same run-once caching as the 5.5 block, kept in its own pair of fields so the two
            ' ranges are evaluated independently.
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If

        If winProps.CF_isTopliteJamb9261225 Then

            Dim lMatchLookup As Single

            lMatchLookup = winPMC.ContainingUnit.Width
            ' Same width key and fixed arguments as the 5-9 lookup, read against the 9-12 table
            ' instead.
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch 9-12", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            ' Writes under the same "Base Price" name as the 5-9 block, so when both conditions
            ' hold this value is the one written last.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, , , , , 64111, dBasePriceHA)


        End If


        'Rule Folder: Transom Glass
        'Rule: New Transom Bronze Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63228(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule: New Transom Glue Chip Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63229(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule: New Transom Grey Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63230(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule Folder: Transom Sealed Unit
        'Rule: New Transom Glass Low E Argon Uni

        'check to see if the conditions are met

        If (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) Then

            ' The Low E Argon child needs two visible answers: glazing method "Double Sealed Unit"
            ' and energetic glass "Low E/Argon". The Q66 answer cannot equal both "Double Sealed
            ' Unit" and "Triple Sealed Unit", so at most one of R63231 and R63233 runs per call.
            If (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) Then

                'run the children rules 

                GeneratePriceMods_PB7_R63231(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        'Rule Folder: Transom Pinhead glass
        'Rule: New Transom Pinhead Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63232(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule Folder: Transom Triple thermo
        'Rule: New Transom 3 Thermol Uni

        'check to see if the conditions are met

        If (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) Then

            ' These two tests are nested in the opposite order to the Low E block. Nesting two
            ' AndAlso tests gives the same result in either order, so only the order in which the
            ' visibility checks are reached changes.
            If (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) Then

                'run the children rules 

                GeneratePriceMods_PB7_R63233(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        'Rule Folder: Transom Haze glass
        'Rule: New Transom Haze Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63234(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

#Region " Transom Bronze Uni "

    ''' <summary>
    ''' Bronze glass child for the extended arch. It writes "Bronze Glass" twice: first 0 + 999998 =
    ''' 999998, then the width lookup from the Bronze or Grey table. Each write is logged as its own
    ''' history entry, first 64241 and then 64242.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63228(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        ' The condition is the literal True, so the body always runs; all filtering is done by the
        ' caller's Q65 test.
        If True Then

            ' 999998 is below 2^24, so a Single holds it exactly and the sum 0 + 999998 has no
            ' rounding.
            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            ' This first write under "Bronze Glass" is followed further down by a second write
            ' under the same name.
            winPMC.SetPriceModValue("Bronze Glass", dBasePrice)

            AddPricingHistory("Bronze Glass", dBasePrice, iUnit, , , , , 64241, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            ' The lookup result replaces dBasePrice rather than being added to it, so 999998 and
            ' the table value reach the container through separate calls.
            lMatchLookup = winPMC.ContainingUnit.Width
            ' The Grey child R63230 reads this same table name, so editing that table changes both
            ' the Bronze and the Grey prices for extended arches.
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Bronze Glass", dBasePrice)

            AddPricingHistory("Bronze Glass", dBasePrice, iUnit, , , , , 64242, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Glue Chip Uni "

    ''' <summary>
    ''' Glue Chip child for the extended arch, with the same two-write pattern as Bronze. It writes
    ''' "Glue Chip Glass" as 999998 (history 64245), then the width lookup from its own Glue Chip
    ''' table (history 64246).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63229(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Glue Chip Glass", dBasePrice)

            AddPricingHistory("Glue Chip Glass", dBasePrice, iUnit, , , , , 64245, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            ' Unlike Bronze and Grey, Glue Chip has a table of its own, keyed by the same unit
            ' width.
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Glue Chip", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Glue Chip Glass", dBasePrice)

            AddPricingHistory("Glue Chip Glass", dBasePrice, iUnit, , , , , 64246, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Grey Uni "

    ''' <summary>
    ''' Grey child for the extended arch. If Q65 is visible and answered "Grey", the caller runs
    ''' this method. It sets "Grey Glass" to 999998 and logs 64243, then reads the shared Bronze or
    ''' Grey table at the unit width, sets "Grey Glass" again and logs 64244.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63230(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Grey Glass", dBasePrice)

            AddPricingHistory("Grey Glass", dBasePrice, iUnit, , , , , 64243, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            ' Same table as the Bronze child, so for equal widths Grey and Bronze get the same
            ' looked-up price, but under different modifier names.
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Grey Glass", dBasePrice)

            AddPricingHistory("Grey Glass", dBasePrice, iUnit, , , , , 64244, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Glass Low E Argon Uni "

    ''' <summary>
    ''' Low E Argon child for the extended arch. It is reached only when the caller's nested Double
    ''' Sealed Unit and Low E/Argon tests both pass. It writes "Low E Argon Glass" as 999998
    ''' (64247), then as the LowE Argon table value at the unit width (64248).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63231(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Low E Argon Glass", dBasePrice)

            AddPricingHistory("Low E Argon Glass", dBasePrice, iUnit, , , , , 64247, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - LowE Argon", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Low E Argon Glass", dBasePrice)

            AddPricingHistory("Low E Argon Glass", dBasePrice, iUnit, , , , , 64248, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Pinhead Uni "

    ''' <summary>
    ''' Pinhead child for the extended arch. It writes "Pinhead Glass" as 999998 (64249), then as
    ''' the Pinhead table value at the unit width (64250).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63232(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Pinhead Glass", dBasePrice)

            AddPricingHistory("Pinhead Glass", dBasePrice, iUnit, , , , , 64249, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Pinhead", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Pinhead Glass", dBasePrice)

            AddPricingHistory("Pinhead Glass", dBasePrice, iUnit, , , , , 64250, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom 3 Thermol Uni "

    ''' <summary>
    ''' Triple-thermo child for the extended arch. It is reached only when the glazing method is
    ''' "Triple Sealed Unit" and the energetic glass is "Low E/Argon". The modifier name "Triple
    ''' Thermo" differs from the table name ("Triple LowE"), so searches by one name will not find
    ''' the other. Its history numbers are 64288 and 64289.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63233(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Triple Thermo", dBasePrice)

            AddPricingHistory("Triple Thermo", dBasePrice, iUnit, , , , , 64288, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Triple LowE", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Triple Thermo", dBasePrice)

            AddPricingHistory("Triple Thermo", dBasePrice, iUnit, , , , , 64289, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Haze Uni "

    ''' <summary>
    ''' Haze child for the extended arch. A Q65 answer of "Sandblast" produces the modifier
    ''' "Sandblast Glass", written as 999998 (64251) and then as the Sandblast table value at the
    ''' unit width (64252).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63234(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Sandblast Glass", dBasePrice)

            AddPricingHistory("Sandblast Glass", dBasePrice, iUnit, , , , , 64251, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Sandblast", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Sandblast Glass", dBasePrice)

            AddPricingHistory("Sandblast Glass", dBasePrice, iUnit, , , , , 64252, dBasePriceHA)

        End If

    End Sub

#End Region

#End Region

#End Region

#End Region

    ''' <summary>
    ''' Ellipse transom rule: it follows the same layout as R62929 but reads the "Transom Ellipse"
    ''' tables and dispatches children R63235 to R63241. Its Grey test comes before Glue Chip, while
    ''' R62929 tests Glue Chip first. Only one glazing type can match, so this order does not change
    ''' which child runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62930(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Rule Folder: Pricing Layout Code
        'Rule Folder: Folder for Rules regarding Transom 5.5
        Dim dBasePrice As Single
        ' As in the arch rule, dBasePriceHA only ever copies dBasePrice before each history call.
        Dim dBasePriceHA As Single
        'Rule: New Transom Ellipse Base Price
        If winProps.CFNotSet_isTopliteJamb55925 Then
            ' This block reads and writes the same CF fields as R62929. If that rule already ran
            ' on this winProps, the block is skipped and the stored result is used.
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If

        ' History number 64112 marks the ellipse 5-9 base price, next to the arch entries 64110
        ' and 64111.
        If winProps.CF_isTopliteJamb55925 Then

            Dim lMatchLookup As Single

            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Ellipse 5-9", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, , , , , 64112, dBasePriceHA)


        End If


        'Rule Folder: Folder for Rules regarding Transom 9.625
        'Rule: New Transom Ellipse Base Price
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            ' The cached 9.26-12.25 result is shared with the arch rule in the same way as the 5.5
            ' one.
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If

        If winProps.CF_isTopliteJamb9261225 Then

            Dim lMatchLookup As Single

            lMatchLookup = winPMC.ContainingUnit.Width
            ' The ellipse 9-12 table is keyed by the same containing-unit width; its Base Price
            ' write is logged as 64113.
            dBasePrice = DataAccess.LookupPricingDim("Transom Ellipse 9-12", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, , , , , 64113, dBasePriceHA)


        End If


        'Rule Folder: Transom Glass
        'Rule: New Transom Bronze Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63235(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule: New Transom Grey Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63236(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule: New Transom Glue Chip Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63237(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule Folder: Transom Sealed Unit
        'Rule: New Transom Glass Low E Argon Uni

        'check to see if the conditions are met

        If (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) Then

            ' Same double-sealed Low E gate as the arch rule, calling the ellipse Low E Argon
            ' child R63238.
            If (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) Then

                'run the children rules 

                GeneratePriceMods_PB7_R63238(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        'Rule Folder: Transom Pinhead glass
        'Rule: New Transom Pinhead Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63239(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule Folder: Transom Triple thermo
        'Rule: New Transom 3 Thermol Uni

        'check to see if the conditions are met

        If (winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod)) Then

            ' Here the method test comes first and the energetic-glass test second; the two nested
            ' tests still give the same result as in R62929.
            If (winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass)) Then

                'run the children rules 

                GeneratePriceMods_PB7_R63240(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        'Rule Folder: Transom Haze glass
        'Rule: New Transom Haze Uni

        'check to see if the conditions are met

        If (winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType)) Then


            'run the children rules 

            GeneratePriceMods_PB7_R63241(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

#Region " Transom Bronze Uni "

    ''' <summary>
    ''' Bronze glass child for the ellipse. It writes "Bronze Glass" as 999998 (64253), then as the
    ''' value from the ellipse Bronze or Grey table at the unit width (64254).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63235(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Bronze Glass", dBasePrice)

            AddPricingHistory("Bronze Glass", dBasePrice, iUnit, , , , , 64253, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            ' The Grey child R63236 reads the same ellipse table, so the two options share one
            ' price list but use separate modifier names.
            dBasePrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Bronze Glass", dBasePrice)

            AddPricingHistory("Bronze Glass", dBasePrice, iUnit, , , , , 64254, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Grey Uni "

    ''' <summary>
    ''' Grey glass child for the ellipse. It writes "Grey Glass" as 999998 (64255), then as the
    ''' shared ellipse Bronze or Grey value (64256).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63236(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Grey Glass", dBasePrice)

            AddPricingHistory("Grey Glass", dBasePrice, iUnit, , , , , 64255, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Grey Glass", dBasePrice)

            AddPricingHistory("Grey Glass", dBasePrice, iUnit, , , , , 64256, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Glue Chip Uni "

    ''' <summary>
    ''' Glue Chip child for the ellipse. It writes "Glue Chip Glass" as 999998 (64257), then as the
    ''' ellipse Glue Chip table value at the unit width (64258).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63237(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Glue Chip Glass", dBasePrice)

            AddPricingHistory("Glue Chip Glass", dBasePrice, iUnit, , , , , 64257, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            dBasePrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Glue Chip", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Glue Chip Glass", dBasePrice)

            AddPricingHistory("Glue Chip Glass", dBasePrice, iUnit, , , , , 64258, dBasePriceHA)

        End If

    End Sub

#End Region

#Region " Transom Glass Low E Argon Uni "

    ''' <summary>
    ''' Low E Argon child for the ellipse, reached through the caller's Double Sealed Unit and Low
    ''' E/Argon gate. It writes "Low E Argon Glass" as 999998 (64259), then as the ellipse LowE
    ''' Argon table value (64260).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63238(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceHA As Single

        If True Then

            dBasePrice = 0

            'multiplier part
            dBasePrice = dBasePrice + 999998

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Low E Argon Glass", dBasePrice)

            AddPricingHistory("Low E Argon Glass", dBasePrice, iUnit, , , , , 64259, dBasePriceHA)


            'sum part
            Dim lMatchLookup As Single
            lMatchLookup = winPMC.ContainingUnit.Width
            ' As in every child here, this lookup replaces dBasePrice instead of adding to it, and
            ' its value reaches the container in a second SetPriceModValue call under the same
            ' name.
            dBasePrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - LowE Argon", "0", lMatchLookup, 0, , Me.m_iPriceBookID)

            dBasePriceHA = dBasePrice

            winPMC.SetPriceModValue("Low E Argon Glass", dBasePrice)

            AddPricingHistory("Low E Argon Glass", dBasePrice, iUnit, , , , , 64260, dBasePriceHA)

        End If

    End Sub

#End Region


#End Region

#End Region

End Class
