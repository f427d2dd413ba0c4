Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.Protocol
Imports ZALDETIA.DataServices
Imports ZALDETIA.BusinessLogic
Imports ZALDETIA.ProjectAudit
Imports ZALDETIA.ProjectAudit.PriceFile
Imports ZALDETIA.ProjectTracking
Imports ZALDETIA.ImportTracking.TextImport
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia.PKLibrary.ParadigmPlus
Imports System.IO


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Pricing Rules"

    '   Generated PriceFile import code for actionSetID = [PB1] and PDC = [PB1: Wood Clad Door]

#Region "R61293-PB1-Transom Arch Glass - Bronze Or Grey"

#End Region 'R61293-PB300835-Transom Arch Glass - Bronze Or Grey

#Region "R61294-PB1-Transom Ellipse Glass - Bronze Or Grey"

#End Region 'R61294-PB300835-Transom Ellipse Glass - Bronze Or Grey

#Region "R61295-PB1-Transom Extended Arch Glass - Bronze Or Grey"

#End Region 'R61295-PB300835-Transom Extended Arch Glass - Bronze Or Grey

#Region "R61296-PB1-Transom Half Moon Glass - Bronze Or Grey"

#End Region 'R61296-PB300835-Transom Half Moon Glass - Bronze Or Grey


#Region "Functions for model pricing for R61293 with actionSetID = PB1"

    ''' <summary>
    ''' Pricing rule PB1: R61293
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R61293(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61293">Question 52</att>
        '   Price File: Transom Arch Glass - Bronze Or Grey
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Bronze" Or _
            winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Grey") Then
            ' LOOKUP [I] [transom arch glass - bronze or grey by width] = <att NAME="TRANSOM_ARCH_GLASS___bronze_or_grey_by_width" LookupTable="Transom Arch Glass - Bronze Or Grey">Transom Arch Glass - Bronze Or Grey</att> WHERE <att NAME="Size" LookupDimension="Width">61293</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2005</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400835, winProps.Width, 0, "0", 61293, 0, 793738)
            ' The four glazing-type blocks compare the same answer against different strings,
            ' so at most one of them fires per call. Each one replaces GT_LITE_PRICE rather
            ' than adding to it. If the answer matches none of them (for example Clear, an
            ' empty string, or Nothing, which VB compares as an empty string), GT_LITE_PRICE
            ' keeps whatever value it had on entry. G_PRICING_TEMP is read straight after the
            ' GetPrice call, so nothing that might change it should be placed between the two.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' The operator passed here has to match what the line above did (EQUAL for a
            ' replacement) so the history explains the stored lite price. The last argument is
            ' the rule number, and it must equal the one added to GENERATED_PRICING_RULE_IDS
            ' on the next line.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40641)
            ' Records that rule 40641 priced this unit. The number pairs with the history
            ' entry above, not with the 61293 passed to GetPrice.
            GENERATED_PRICING_RULE_IDS.Add(40641)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61293">Question 52</att>
        '   Price File: Transom Arch Glass - Glue Chip
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            ' LOOKUP [I] [transom arch glass - glue chip by width] = <att NAME="TRANSOM_ARCH_GLASS___glue_chip_by_width" LookupTable="Transom Arch Glass - Glue Chip" Prefix="0">Transom Arch Glass - Glue Chip</att> WHERE <att NAME="Size" LookupDimension="Width">61293</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2005</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400840, winProps.Width, 0, "0", 61293, 0, 793738)
            ' Glue Chip replaces the lite price the same way Bronze or Grey does. Only the
            ' first GetPrice argument (400840) and the rule number (40646) differ.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' Kept in step with the replacement above; a change to the operator or the rule
            ' number here must be made in both places.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40646)
            GENERATED_PRICING_RULE_IDS.Add(40646)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61293">Question 52</att>
        '   Price File: Transom Arch Glass - Pinhead
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            ' LOOKUP [I] [transom arch glass - pinhead by width] = <att NAME="TRANSOM_ARCH_GLASS___pinhead_by_width" LookupTable="Transom Arch Glass - Pinhead" Prefix="0">Transom Arch Glass - Pinhead</att> WHERE <att NAME="Size" LookupDimension="Width">61293</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2005</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400845, winProps.Width, 0, "0", 61293, 0, 793738)
            ' Pinhead follows the same replace pattern. Since the type answer can match only
            ' one string, this never stacks on a Bronze, Grey or Glue Chip price from this
            ' method.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40658)
            GENERATED_PRICING_RULE_IDS.Add(40658)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61293">Question 52</att>
        '   Price File: Transom Arch Glass - Sandblast
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            ' LOOKUP [I] [transom arch glass - sandblast by width] = <att NAME="TRANSOM_ARCH_GLASS___sandblast_by_width" LookupTable="Transom Arch Glass - Sandblast" Prefix="0">Transom Arch Glass - Sandblast</att> WHERE <att NAME="Size" LookupDimension="Width">61293</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2005</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400847, winProps.Width, 0, "0", 61293, 0, 793738)
            ' Sandblast is the last of the mutually exclusive type blocks. Anything after this
            ' point in the method either adds to or replaces the value set here.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40660)
            GENERATED_PRICING_RULE_IDS.Add(40660)
        End If

        '   Paradigm: [ 54 ] Panel Glazing - Energetic GLass <att NAME="FIELD_DOOR_PANEL_ENERGETIC_GLASS_ANS" PDCID="61293">Low E/Argon - Centered</att>
        '   Price File: Transom Arch Glass - LowE Argon
        If (winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" _
            And IsVisible(winProps.Q54_DoorPanel_EnergeticGlass)) Then
            ' ADD [I] [transom arch glass - lowE in argon by width] {+ paradigm-based-pricing-rule +}
            ' LOOKUP [I] [transom arch glass - lowE in argon by width] = <att NAME="TRANSOM_ARCH_GLASS___lowE_in_argon_by_width" LookupTable="Transom Arch Glass - LowE Argon" Prefix="0">Transom Arch Glass - LowE Argon</att> WHERE <att NAME="Size" LookupDimension="Width">61293</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2005</att>), <att NAME="Prefix">793738</att> = ("0")) {+ bring-forward +}
            Me.GetPrice(400843, winProps.Width, 0, "0", 61293, 0, 793738)
            ' Unlike the glazing-type blocks above, this one adds to GT_LITE_PRICE instead of
            ' replacing it, so it has to run after them. If the Bronze lookup gives 120 and
            ' this lookup gives 35, the lite price ends at 155. Moved above them, the type
            ' block would overwrite the 35. It only fires while question 54 is visible, so a
            ' hidden Low E/Argon answer adds nothing. The type blocks do not check visibility
            ' at all.
            winPMC.SetPriceModValue(GT_LITE_PRICE, winPMC.GetPriceModValue(GT_LITE_PRICE) + G_PRICING_TEMP)
            ' PRICING_OPERATOR_ADD mirrors the addition on the line above. The history entry
            ' holds only the amount added (the 35 in the example), not the running total of
            ' 155.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_ADD, 40656)
            ' The rule number here must be the same one passed to AddPricingHistory above, so
            ' the recorded rule list and the history agree.
            GENERATED_PRICING_RULE_IDS.Add(40656)
        End If

        '   Paradigm: [ 51 ] Panel Glazing - Method <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_METHOD_QUESTION" PDCID="61293">Triple Sealed Unit</att>
        '   Price File: Transom Arch Glass- Triple LowE
        If (winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" _
            And IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)) Then
            ' LOOKUP [I] [arch glass - triple lowE in argon by width] = <att NAME="ARCH_GLASS___triple_lowE_in_argon_by_width" LookupTable="Transom Arch Glass- Triple LowE" Prefix="0">Transom Arch Glass- Triple LowE</att> WHERE <att NAME="Size" LookupDimension="Width">61293</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2005</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400861, winProps.Width, 0, "0", 61293, 0, 793738)
            ' This block replaces GT_LITE_PRICE outright and runs last. When Triple Sealed
            ' Unit applies and question 51 is visible, any glazing-type price and any Low
            ' E/Argon amount set above are discarded. In the example, 155 becomes just the
            ' triple lookup value. If it were moved before the Low E/Argon block, the 35 would
            ' be added on top of the triple price instead.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' EQUAL matches the replacement above, so the history shows the triple lookup
            ' value as the whole lite price at this point.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40662)
            ' Rule 40662 is recorded whenever the triple price is applied, even though earlier
            ' rules in this method may already have been recorded for the same unit.
            GENERATED_PRICING_RULE_IDS.Add(40662)
        End If

    End Sub

#End Region 'R61293-PB300835-Transom Arch Glass - Bronze Or Grey

#Region "Functions for model pricing for R61294 with actionSetID = PB1"

    ''' <summary>
    ''' Pricing rule PB1: R61294
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R61294(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61294">Question 52</att>
        '   Price File: Transom Ellipse Glass - Bronze Or Grey
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Bronze" Or _
            winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Grey") Then
            ' LOOKUP [I] [transom ellipse - bronze or grey] = <att NAME="TRANSOM_ELLIPSE___bronze_or_grey" LookupTable="Transom Ellipse Glass - Bronze Or Grey">Transom Ellipse Glass - Bronze Or Grey</att> WHERE <att NAME="Size" LookupDimension="Width">61294</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2006</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400865, winProps.Width, 0, "0", 61294, 0, 793738)
            ' Same sequence as the arch rule: type blocks replace, Low E/Argon adds, then
            ' Triple Sealed Unit replaces. The fifth GetPrice argument is this method's own
            ' number, 61294, in every block. A block copied in from another shape needs that
            ' changed along with the first argument and the rule number.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' EQUAL matches the replacement above. Rule 40666 must stay the same here and on
            ' the next line.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40666)
            GENERATED_PRICING_RULE_IDS.Add(40666)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61294">Question 52</att>
        '   Price File: Transom Ellipse Glass - Glue Chip
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            ' LOOKUP [I] [transom ellipse glass - glue chip by width] = <att NAME="TRANSOM_ELLIPSE_GLASS___glue_chip_by_width" LookupTable="Transom Ellipse Glass - Glue Chip" Prefix="0">Transom Ellipse Glass - Glue Chip</att> WHERE <att NAME="Size" LookupDimension="Width">61294</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2006</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400870, winProps.Width, 0, "0", 61294, 0, 793738)
            ' Replaces the ellipse lite price only for an exact "Glue Chip" answer. Other
            ' spellings or casing variants fall through to no type price.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40668)
            GENERATED_PRICING_RULE_IDS.Add(40668)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61294">Question 52</att>
        '   Price File: Transom Ellipse Glass - Pinhead
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            ' LOOKUP [I] [transom ellipse glass - pinhead by width] = <att NAME="TRANSOM_ELLIPSE_GLASS___pinhead_by_width" LookupTable="Transom Ellipse Glass - Pinhead" Prefix="0">Transom Ellipse Glass - Pinhead</att> WHERE <att NAME="Size" LookupDimension="Width">61294</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2006</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400875, winProps.Width, 0, "0", 61294, 0, 793738)
            ' At most one type block fires, so this never combines with the Bronze, Grey or
            ' Glue Chip ellipse prices.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40670)
            GENERATED_PRICING_RULE_IDS.Add(40670)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61294">Question 52</att>
        '   Price File: Transom Ellipse Glass - Sandblast
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            ' LOOKUP [I] [transom ellipse glass - sandblast by width] = <att NAME="TRANSOM_ELLIPSE_GLASS___sandblast_by_width" LookupTable="Transom Ellipse Glass - Sandblast" Prefix="0">Transom Ellipse Glass - Sandblast</att> WHERE <att NAME="Size" LookupDimension="Width">61294</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2006</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400877, winProps.Width, 0, "0", 61294, 0, 793738)
            ' After this point, the ellipse lite price holds the type price, or its entry
            ' value if no type matched.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40672)
            GENERATED_PRICING_RULE_IDS.Add(40672)
        End If

        '   Paradigm: [ 54 ] Panel Glazing - Energetic GLass <att NAME="FIELD_DOOR_PANEL_ENERGETIC_GLASS_ANS" PDCID="61294">Low E/Argon - Centered</att>
        '   Price File: Transom Ellipse Glass - LowE Argon
        If (winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" _
            And IsVisible(winProps.Q54_DoorPanel_EnergeticGlass)) Then
            ' ADD [I] [transom ellipse glass - lowE in argon by width] {+ paradigm-based-pricing-rule +}
            ' LOOKUP [I] [transom glass - lowE in argon by width] = <att NAME="TRANSOM_GLASS___lowE_in_argon_by_width" LookupTable="Transom Ellipse Glass - LowE Argon" Prefix="0">Transom Ellipse Glass - LowE Argon</att> WHERE <att NAME="Size" LookupDimension="Width">61294</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2006</att>), <att NAME="Prefix">793738</att> = ("0")) {+ bring-forward +}
            Me.GetPrice(400873, winProps.Width, 0, "0", 61294, 0, 793738)
            ' Adds onto the ellipse lite price set above, or onto the entry value when no type
            ' block fired. It must stay after the type blocks for the same reason as in the
            ' arch rule.
            winPMC.SetPriceModValue(GT_LITE_PRICE, winPMC.GetPriceModValue(GT_LITE_PRICE) + G_PRICING_TEMP)
            ' Records only the added amount, under PRICING_OPERATOR_ADD, with rule 40680.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_ADD, 40680)
            GENERATED_PRICING_RULE_IDS.Add(40680)
        End If

        '   Paradigm: [ 51 ] Panel Glazing - Method <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_METHOD_QUESTION" PDCID="61294">Triple Sealed Unit</att>
        '   Price File: Transom Ellipse Glass - Triple LowE
        If (winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" _
            And IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)) Then
            ' LOOKUP [I] [transom ellipse glass - triple lowE by width] = <att NAME="TRANSOM_ELLIPSE_GLASS___triple_lowE_by_width" LookupTable="Transom Ellipse Glass - Triple LowE" Prefix="0">Transom Ellipse Glass - Triple LowE</att> WHERE <att NAME="Size" LookupDimension="Width">61294</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2006</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400879, winProps.Width, 0, "0", 61294, 0, 793738)
            ' Runs last and replaces the lite price. A visible Triple Sealed Unit answer on an
            ' ellipse transom therefore drops any type price and Low E/Argon amount set above
            ' in this method.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' EQUAL reflects that the triple value is the whole lite price from here on.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40674)
            GENERATED_PRICING_RULE_IDS.Add(40674)
        End If

    End Sub

#End Region 'R61294-PB300835-Transom Ellipse Glass - Bronze Or Grey

#Region "Functions for model pricing for R61295 with actionSetID = PB1"

    ''' <summary>
    ''' Pricing rule PB1: R61295
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R61295(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61295">Question 52</att>
        '   Price File: Transom Extended Arch Glass - Bronze Or Grey
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Bronze" Or _
            winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Grey") Then
            ' LOOKUP [I] [transom extended arch - bronze or grey] = <att NAME="TRANSOM_EXTENDED_ARCH___bronze_or_grey" LookupTable="Transom Extended Arch Glass - Bronze Or Grey">Transom Extended Arch Glass - Bronze Or Grey</att> WHERE <att NAME="Size" LookupDimension="Width">61295</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2007</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400883, winProps.Width, 0, "0", 61295, 0, 793738)
            ' Extended arch follows the same order and the same replace, add, replace effects.
            ' The fifth GetPrice argument is 61295 throughout this method.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' Operator and rule number must match the replacement above and the list entry
            ' below.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40684)
            GENERATED_PRICING_RULE_IDS.Add(40684)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61295">Question 52</att>
        '   Price File: Transom Extended Arch Glass - Glue Chip
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            ' LOOKUP [I] [transom extended arch glass - glue chip by width] = <att NAME="TRANSOM_EXTENDED_ARCH_GLASS___glue_chip_by_width" LookupTable="Transom Extended Arch Glass - Glue Chip" Prefix="0">Transom Extended Arch Glass - Glue Chip</att> WHERE <att NAME="Size" LookupDimension="Width">61295</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2007</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400888, winProps.Width, 0, "0", 61295, 0, 793738)
            ' Exact match on "Glue Chip" only; any other answer leaves this block out.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40686)
            GENERATED_PRICING_RULE_IDS.Add(40686)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61295">Question 52</att>
        '   Price File: Transom Extended Arch Glass - Pinhead
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            ' LOOKUP [I] [transom extended arch glass - glue chip by width] = <att NAME="TRANSOM_EXTENDED_ARCH_GLASS___glue_chip_by_width" LookupTable="Transom Extended Arch Glass - Pinhead" Prefix="0">Transom Extended Arch Glass - Pinhead</att> WHERE <att NAME="Size" LookupDimension="Width">61295</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2007</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400893, winProps.Width, 0, "0", 61295, 0, 793738)
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40688)
            ' Rule 40688 is the one recorded for a Pinhead extended arch, and it must match
            ' the history entry above.
            GENERATED_PRICING_RULE_IDS.Add(40688)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61295">Question 52</att>
        '   Price File: Transom Extended Arch Glass - Sandblast
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            ' LOOKUP [I] [transom extended arch glass - sandblast by width] = <att NAME="TRANSOM_EXTENDED_ARCH_GLASS___sandblast_by_width" LookupTable="Transom Extended Arch Glass - Sandblast" Prefix="0">Transom Extended Arch Glass - Sandblast</att> WHERE <att NAME="Size" LookupDimension="Width">61295</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2007</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400895, winProps.Width, 0, "0", 61295, 0, 793738)
            ' The last type block. From here the lite price is either one type price or the
            ' entry value.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40690)
            GENERATED_PRICING_RULE_IDS.Add(40690)
        End If

        '   Paradigm: [ 54 ] Panel Glazing - Energetic GLass <att NAME="FIELD_DOOR_PANEL_ENERGETIC_GLASS_ANS" PDCID="61295">Low E/Argon - Centered</att>
        '   Price File: Transom Extended Arch Glass - LowE Argon
        If (winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" _
            And IsVisible(winProps.Q54_DoorPanel_EnergeticGlass)) Then
            ' ADD [I] [transom extended arch glass - lowE in argon by width] {+ paradigm-based-pricing-rule +}
            ' LOOKUP [I] [transom glass - lowE in argon by width] = <att NAME="TRANSOM_GLASS___lowE_in_argon_by_width" LookupTable="Transom Extended Arch Glass- LowE Argon" Prefix="0">Transom Extended Arch Glass - LowE Argon</att> WHERE <att NAME="Size" LookupDimension="Width">61295</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2007</att>), <att NAME="Prefix">793738</att> = ("0")) {+ bring-forward +}
            Me.GetPrice(400891, winProps.Width, 0, "0", 61295, 0, 793738)
            ' Adds to whatever the type blocks left, and only while question 54 is visible. It
            ' has to come before the triple block, which replaces the total.
            winPMC.SetPriceModValue(GT_LITE_PRICE, winPMC.GetPriceModValue(GT_LITE_PRICE) + G_PRICING_TEMP)
            ' The history shows the added amount alone, under PRICING_OPERATOR_ADD, with rule
            ' 40698.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_ADD, 40698)
            GENERATED_PRICING_RULE_IDS.Add(40698)
        End If

        '   Paradigm: [ 51 ] Panel Glazing - Method <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_METHOD_QUESTION" PDCID="61295">Triple Sealed Unit</att>
        '   Price File: Transom Extended Arch Glass - Triple LowE
        If (winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" _
            And IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)) Then
            ' LOOKUP [I] [transom extended arch glass - triple lowE by width] = <att NAME="TRANSOM_EXTENDED_ARCH_GLASS___triple_lowE_by_width" LookupTable="Transom Extended Arch Glass - Triple LowE" Prefix="0">Transom Extended Arch Glass - Triple LowE</att> WHERE <att NAME="Size" LookupDimension="Width">61295</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2007</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400897, winProps.Width, 0, "0", 61295, 0, 793738)
            ' Replaces the lite price, so with Triple Sealed Unit visible, the extended arch
            ' price is the triple lookup value alone.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' EQUAL matches the replacement; rule 40692 is used here and on the next line.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40692)
            GENERATED_PRICING_RULE_IDS.Add(40692)
        End If

    End Sub

#End Region 'R61295-PB300835-Transom Extended Arch Glass - Bronze Or Grey

#Region "Functions for model pricing for R61296 with actionSetID = PB1"

    ''' <summary>
    ''' Pricing rule PB1: R61296
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R61296(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61296">Question 52</att>
        '   Price File: Transom Half Moon Glass Bronze Or Grey
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Bronze" Or _
            winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Grey") Then
            ' LOOKUP [I] [transom eliptical glass by width] = <att NAME="TRANSOM_ELIPTICAL_GLASS___bronze_or_grey" LookupTable="Transom Half Moon Glass Bronze Or Grey">Transom Half Moon Glass Bronze Or Grey</att> WHERE <att NAME="Size" LookupDimension="Width">61296</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2008</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400901, winProps.Width, 0, "0", 61296, 0, 793738)
            ' Half moon uses the same sequence as the other shapes, with 61296 as the fifth
            ' GetPrice argument throughout.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' Operator and rule number are kept in step with the replacement above and the
            ' list entry below.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40702)
            GENERATED_PRICING_RULE_IDS.Add(40702)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61296">Question 52</att>
        '   Price File: Transom Half Moon Glass Glue Chip
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            ' LOOKUP [I] [transom half  glass - glue chip by width] = <att NAME="TRANSOM_HALF__GLASS___glue_chip_by_width" LookupTable="Transom Half Moon Glass Glue Chip" Prefix="0">Transom Half Moon Glass Glue Chip</att> WHERE <att NAME="Size" LookupDimension="Width">61296</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2008</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400903, winProps.Width, 0, "0", 61296, 0, 793738)
            ' Glue Chip replaces the half moon lite price; it never combines with another type
            ' price from this method.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40704)
            GENERATED_PRICING_RULE_IDS.Add(40704)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61296">Question 52</att>
        '   Price File: Transom Half Moon Glass Pinhead
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            ' LOOKUP [I] [transom half  glass - pinhead by width] = <att NAME="TRANSOM_HALF__GLASS___pinhead_by_width" LookupTable="Transom Half Moon Glass Pinhead" Prefix="0">Transom Half Moon Glass Pinhead</att> WHERE <att NAME="Size" LookupDimension="Width">61296</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2008</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400905, winProps.Width, 0, "0", 61296, 0, 793738)
            ' Pinhead replaces the lite price the same way; only the first GetPrice argument
            ' (400905) and rule 40706 distinguish it.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40706)
            GENERATED_PRICING_RULE_IDS.Add(40706)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="61296">Question 52</att>
        '   Price File: Transom Half Moon Glass Sandblast
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            ' LOOKUP [I] [transom half  glass - sandblast by width] = <att NAME="TRANSOM_HALF__GLASS___sandblast_by_width" LookupTable="Transom Half Moon Glass Sandblast" Prefix="0">Transom Half Moon Glass Sandblast</att> WHERE <att NAME="Size" LookupDimension="Width">61296</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2008</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400907, winProps.Width, 0, "0", 61296, 0, 793738)
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40708)
            GENERATED_PRICING_RULE_IDS.Add(40708)
        End If

        '   Paradigm: [ 54 ] Panel Glazing - Energetic GLass <att NAME="FIELD_DOOR_PANEL_ENERGETIC_GLASS_ANS" PDCID="61296">Low E/Argon - Centered</att>
        '   Price File: Transom Half Moon Glass LowE Argon
        If (winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" _
            And IsVisible(winProps.Q54_DoorPanel_EnergeticGlass)) Then
            ' ADD [I] [transom half  glass - lowE by width] {+ paradigm-based-pricing-rule +}
            ' LOOKUP [I] [transom half  glass - lowE by width] = <att NAME="TRANSOM_HALF__GLASS___lowE_by_width" LookupTable="Transom Half Moon Glass LowE Argon" Prefix="0">Transom Half Moon Glass LowE Argon</att> WHERE <att NAME="Size" LookupDimension="Width">61296</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2008</att>), <att NAME="Prefix">793738</att> = ("0")) {+ bring-forward +}
            Me.GetPrice(400909, winProps.Width, 0, "0", 61296, 0, 793738)
            ' Adds onto the half moon lite price left by the type blocks. If no type matched,
            ' it adds onto the value GT_LITE_PRICE had on entry.
            winPMC.SetPriceModValue(GT_LITE_PRICE, winPMC.GetPriceModValue(GT_LITE_PRICE) + G_PRICING_TEMP)
            ' Records the added amount only, under PRICING_OPERATOR_ADD, with rule 40716.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_ADD, 40716)
            GENERATED_PRICING_RULE_IDS.Add(40716)
        End If

        '   Paradigm: [ 51 ] Panel Glazing - Method <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_METHOD_QUESTION" PDCID="61296">Triple Sealed Unit</att>
        '   Price File: Transom Half Moon Glass Triple LowE
        If (winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" _
            And IsVisible(winProps.Q51_DoorPanel_StandardGlazingMethod)) Then
            ' LOOKUP [I] [transom half  glass - triple lowE by width] = <att NAME="TRANSOM_HALF__GLASS___triple_lowE_by_width" LookupTable="Transom Half Moon Glass Triple LowE" Prefix="0">Transom Half Moon Glass Triple LowE</att> WHERE <att NAME="Size" LookupDimension="Width">61296</att> = (<att TABLE="THIS">Window Information</att> . <att NAME="WIDTH">2008</att>), <att NAME="Prefix">793738</att> = ("0")) {+ paradigm-based-pricing-rule +}
            Me.GetPrice(400911, winProps.Width, 0, "0", 61296, 0, 793738)
            ' Runs last and replaces the half moon lite price, discarding the type price and
            ' any Low E/Argon amount added just above.
            winPMC.SetPriceModValue(GT_LITE_PRICE, G_PRICING_TEMP)
            ' EQUAL shows the triple value as the full lite price; rule 40710 must match the
            ' next line.
            AddPricingHistory(GT_LITE_PRICE, G_PRICING_TEMP, iUnit, NONE, , NONE, PRICING_OPERATOR_EQUAL, 40710)
            GENERATED_PRICING_RULE_IDS.Add(40710)
        End If

    End Sub

#End Region 'R61296-PB300835-Transom Half Moon Glass - Bronze Or Grey

#Region "Functions for model pricing for R64822 with actionSetID = PB1"

    ''' <summary>
    ''' Pricing rule PB1: R64822
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R64822(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="64822">Question 52</att>
        '   Price File: Generic Trim - Bronze / Grey
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Bronze" OrElse _
            winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Grey") Then
            ' LOOKUP {+ paradigm-based-pricing-rule +}
            ' - lookup already handled in existing generic rule R56962
            Me.GeneratePriceMods_PB1_R56962(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="64822">Question 52</att>
        '   Price File: Generic Trim - Sandblast
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            ' LOOKUP {+ paradigm-based-pricing-rule +}
            ' - lookup already handled in existing generic rule R56981
            Me.GeneratePriceMods_PB1_R56981(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="64822">Question 52</att>
        '   Price File: Generic Trim - Pinehead
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            ' LOOKUP {+ paradigm-based-pricing-rule +}
            ' - lookup already handled in existing generic rule R56976
            Me.GeneratePriceMods_PB1_R56976(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '   Paradigm: [ 52 ] Panel Glazing - Type <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_TYPE_QUESTION" PDCID="64822">Question 52</att>
        '   Price File: Generic Trim - Glue Chip
        If (winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            ' LOOKUP {+ paradigm-based-pricing-rule +}
            ' - lookup already handled in existing generic rule R56971
            Me.GeneratePriceMods_PB1_R56971(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '   Paradigm: [ 54 ] Panel Glazing - Energetic GLass <att NAME="FIELD_DOOR_PANEL_ENERGETIC_GLASS_ANS" PDCID="64822">Low E/Argon - Centered</att>
        '   Price File: Generic Trim - Low-E Argon
        If (winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") Then
            ' LOOKUP {+ paradigm-based-pricing-rule +}
            ' - lookup already handled in existing generic rule R56982
            Me.GeneratePriceMods_PB1_R56982(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '   Paradigm: [ 51 ] Panel Glazing - Method <att NAME="FIELD_DOOR_PANEL_STANDARD_GLAZING_METHOD_QUESTION" PDCID="64822">Triple Sealed Unit</att>
        '   Price File: Generic Trim - Double Sealed Unit
        If (winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso _
            winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear" AndAlso _
            winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") Then
            ' LOOKUP {+ paradigm-based-pricing-rule +}
            ' - lookup already handled in existing generic rule R56987
            Me.GeneratePriceMods_PB1_R56987(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

#End Region

#End Region 'Generated Pricing Rules

End Class
