' Prices the glass and base-price options of transom half moon and transom arch units by writing
' named price modifiers into the window's PriceModContainer and recording each write in the
' pricing history. Each glass method follows the same two-step pattern. It first sets its modifier
' to 999998, then overwrites the same modifier with a value looked up from a named pricing table
' by the containing unit's width, or by its height in one case. The arch entry method caches two
' custom jamb conditions on the WindowInfo_PB4 object, sets "Base Price" from the matching arch
' table, and then calls the arch glass method chosen by the door panel glazing answers. All of
' this is compiled only when COMPILE_INSIDE_VSA is defined.
Imports ZALDETIA.DataServices.TimeCostDataLogger
Imports ZALDETIA.Services
Imports WeltaRia.ProductionLibrary
Imports ZALDETIA.DataServices
Imports ZALDETIA.Services.MessageManagement
Imports ZALDETIA.DataService
Imports ZALDETIA.ProductionService.BusinessObjects
Imports ZALDETIA.Services.Paradigm
Imports ZALDETIA.Services.Printing.Paradigm
Imports ZALDETIA.DataServices.Paradigm
Imports ZALDETIA.ProductionService.Paradigm
Imports WeltaRia.DataAccessInterface.DataModels
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Data
Imports WeltaRia.PriceZoneObjects
Imports WeltaRia.ExpressionDesigner.Interface
Imports WeltaRia.Engine

#If COMPILE_INSIDE_VSA Then
Imports ZALDETIA.Reporting.Writing
Imports WeltaRia.ParadigmReporter.ReportInterface
Imports WeltaRia.ParadigmEstimator.Interface
Imports WeltaRia.ParadigmEstimator
#End If

Partial Public Class GeneratedScript_Pricing

    Inherits NonCS_Pricing

#If COMPILE_INSIDE_VSA Then
    ''' <summary>
    ''' Prices "Pinhead Glass" for a half moon transom from the pinhead table, keyed on unit width.
    ''' The method takes wsProps, winProps and gaProps to match its siblings, but its body reads
    ''' only winPMC, iUnit and the price book id.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62607(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The condition is constant, so this block always runs; its locals live only inside the
        ' block.
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            ' PM_RAWCALC starts at 0, so PM_OVERRIDE is 999998 + 0 = 999998. Copying it here makes
            ' the history entry record 999998 as both the set value and the raw value. The number
            ' is below 2^24, so a Single holds it exactly.
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Pinhead Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Pinhead Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62604, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Pinhead_Glass_Price
            ' Step 1 reuses PM_OVERRIDE as the lookup key. For example, a unit 36 wide is looked
            ' up as 36, and whatever the table returns replaces the 999998 set above under the
            ' same modifier name.
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass Pinhead", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            ' The looked-up number becomes both the applied value and the raw value in the second
            ' history entry. That entry has its own id, distinct from the Step 0 entry's id.
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Pinhead Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Pinhead Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62608, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Pinhead_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Same two-step pattern as the pinhead method, writing "Glue Chip Glass" from the half moon
    ''' glue chip table, keyed on width.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62606(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Glue Chip Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Glue Chip Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62605, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Glue_Chip_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass Glue Chip", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Glue Chip Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Glue Chip Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62610, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Glue_Chip_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Writes "Grey Glass" for a half moon transom. The history ids differ from those of the bronze
    ''' method further down.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62601(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Grey Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Grey Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62594, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            ' Grey and bronze half moon glass both read the "Bronze Or Grey" table. A change to
            ' that table moves both the "Grey Glass" and "Bronze Glass" modifiers.
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Grey Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Grey Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62612, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Unlike most methods here, this one splits the two steps. The 999998 value for "Low E Argon
    ''' Glass" is always set, but the width lookup runs only under the energetic glass condition
    ''' below.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62592(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0


            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Low E Argon Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Low E Argon Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62593, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:LowE_Argon_Glass_Price
        End If
        ' Runs only when the door panel energetic glass answer is exactly "Low E/Argon" and that
        ' question is visible. An answer on a hidden question does not count. When this is false,
        ' "Low E Argon Glass" keeps the 999998 set above.
        If (winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)) Then
            ' These locals restart at 0 because the first block's variables went out of scope at
            ' its End If. Step 1 does not depend on Step 0's values.
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass LowE Argon", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Low E Argon Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Low E Argon Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62591, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:LowE_Argon_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Writes "Sandblast Glass" for a half moon transom, using the same Step 0 value and then a
    ''' table lookup.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62602(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Sandblast Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Sandblast Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62596, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Sandblast_Glass_Price
            ' This is the only half moon lookup in the file keyed on the containing unit's height
            ' rather than its width. A tall, narrow unit is therefore priced by its height here.
            PM_OVERRIDE = winPMC.ContainingUnit.Height
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass Sandblast", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Sandblast Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Sandblast Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62609, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Sandblast_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Writes "Bronze Glass" for a half moon transom from the same shared bronze-or-grey table as
    ''' the grey method, with its own pair of history ids.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62603(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Bronze Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Bronze Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62595, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Bronze Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Bronze Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62611, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Like the Low E Argon method, this one sets "Triple Thermo" to 999998 unconditionally and
    ''' replaces it from the triple LowE table only under the Low E/Argon condition.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62743(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Triple Thermo", PM_OVERRIDE)
            Me.AddPricingHistory("Triple Thermo", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62741, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Triple_Thermo_Price
        End If
        ' This method tests only the energetic glass answer, with no check on the glazing method
        ' question. Any Low E/Argon answer that is visible therefore triggers the triple table
        ' lookup.
        If (winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58311_58_total As Single = 0
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Half Moon Glass Triple LowE", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Triple Thermo", PM_OVERRIDE)
            Me.AddPricingHistory("Triple Thermo", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62742, PM_RAWCALC, False)
            pri_ciExpr_58311_58_total = pri_ciExpr_58311_58_total + PM_OVERRIDE '!!SR:Triple_Thermo_Price
        End If
    End Sub

    ''' <summary>
    ''' Entry point for transom arch pricing. It sets "Base Price" from one or both jamb-range
    ''' tables, then calls at most one arch glass type method and at most one arch Low E method,
    ''' depending on the door panel answers.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62483(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each CustomCondition result is cached on winProps behind a NotSet flag. It is evaluated
        ' at most once per WindowInfo_PB4 object, and later calls reuse the stored Boolean.
        If winProps.CFNotSet_isTopliteJamb55925 Then
            ' The condition receives the container and the price book id through a
            ' CustomPricingConditionParam, and its result is stored before the flag is cleared.
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If
        ' When the first jamb condition holds, "Base Price" is set from the "Transom Arch 5-9"
        ' table keyed on unit width. There is no Step 0 value here.
        If (winProps.CF_isTopliteJamb55925) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58480_17_total As Single = 0
            Dim pri_ugrilles_53771_14_total As Single = 0
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch 5-9", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Base Price", PM_OVERRIDE)
            Me.AddPricingHistory("Base Price", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 36101, PM_RAWCALC, False)
            pri_ugrilles_53771_14_total = pri_ugrilles_53771_14_total + PM_OVERRIDE '!!SR:Base_Price
        End If
        ' The second jamb condition is cached the same way. It is evaluated even when the first
        ' one was true, because the two ranges are checked independently.
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If
        ' If both jamb conditions are true, both lookups run in this order, so the "Transom Arch
        ' 9-12" value is the last one passed to SetPriceModValue for "Base Price".
        If (winProps.CF_isTopliteJamb9261225) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58480_34_total As Single = 0
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch 9-12", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Base Price", PM_OVERRIDE)
            Me.AddPricingHistory("Base Price", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62587, PM_RAWCALC, False)
            pri_ciExpr_58480_34_total = pri_ciExpr_58480_34_total + PM_OVERRIDE '!!SR:Base_Price
        End If
        ' The glazing type branches compare one answer string against different literals. At most
        ' one of Bronze, Glue Chip, Grey, Pinhead or Sandblast can match, so at most one glass
        ' type method runs per call.
        If (winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB4_R62619(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB4_R62626(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB4_R62629(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Arch Low E Argon pricing needs two visible answers: "Double Sealed Unit" for the glazing
        ' method and "Low E/Argon" for the energetic glass.
        If (winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod)) Then
            If (winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)) Then
                GeneratePriceMods_PB4_R62628(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The Pinhead and Sandblast checks come after the Low E branch. Because they write
        ' different modifier names, this order changes only the order of history entries.
        If (winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB4_R62627(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)) Then
            GeneratePriceMods_PB4_R62630(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Triple pricing needs the same Low E/Argon answer with "Triple Sealed Unit" instead.
        ' Since the glazing method answer cannot equal both literals, this branch and the double
        ' sealed branch never both run.
        If (winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)) Then
            If (winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod)) Then
                GeneratePriceMods_PB4_R62740(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arch counterpart of the bronze glass method. It is called only for a visible "Bronze"
    ''' glazing type and writes "Bronze Glass" from the arch bronze-or-grey table, keyed on width.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62619(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_14_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Bronze Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Bronze Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62620, PM_RAWCALC, False)
            pri_ciExpr_58598_14_total = pri_ciExpr_58598_14_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            ' The arch grey method reads this same table, so bronze and grey arch glass are priced
            ' from one set of rows.
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Bronze Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Bronze Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62613, PM_RAWCALC, False)
            pri_ciExpr_58598_14_total = pri_ciExpr_58598_14_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Called only for a visible "Glue Chip" glazing type. It sets "Glue Chip Glass" to 999998,
    ''' then replaces it from the arch glue chip table by unit width.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62626(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_24_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Glue Chip Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Glue Chip Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62621, PM_RAWCALC, False)
            pri_ciExpr_58598_24_total = pri_ciExpr_58598_24_total + PM_OVERRIDE '!!SR:Glue_Chip_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass - Glue Chip", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Glue Chip Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Glue Chip Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62614, PM_RAWCALC, False)
            pri_ciExpr_58598_24_total = pri_ciExpr_58598_24_total + PM_OVERRIDE '!!SR:Glue_Chip_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Called only for a visible "Grey" glazing type. It writes "Grey Glass" through the Step 0
    ''' value and then the lookup.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62629(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_29_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Grey Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Grey Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62622, PM_RAWCALC, False)
            pri_ciExpr_58598_29_total = pri_ciExpr_58598_29_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            ' The table name matches the arch bronze method, so a grey arch and a bronze arch of
            ' equal width get the same looked-up value under different modifier names.
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Grey Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Grey Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62618, PM_RAWCALC, False)
            pri_ciExpr_58598_29_total = pri_ciExpr_58598_29_total + PM_OVERRIDE '!!SR:Bronze_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Reached only through the double sealed plus Low E/Argon branch of the arch entry method.
    ''' Unlike the half moon Low E method, both steps here run unconditionally once called.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62628(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_25_total As Single = 0


            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Low E Argon Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Low E Argon Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62623, PM_RAWCALC, False)
            pri_ciExpr_58598_25_total = pri_ciExpr_58598_25_total + PM_OVERRIDE '!!SR:LowE_Argon_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass - LowE Argon", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Low E Argon Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Low E Argon Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62615, PM_RAWCALC, False)
            pri_ciExpr_58598_25_total = pri_ciExpr_58598_25_total + PM_OVERRIDE '!!SR:LowE_Argon_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Called only for a visible "Pinhead" glazing type. It writes "Pinhead Glass" from the arch
    ''' pinhead table by unit width.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62627(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_26_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Pinhead Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Pinhead Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62624, PM_RAWCALC, False)
            pri_ciExpr_58598_26_total = pri_ciExpr_58598_26_total + PM_OVERRIDE '!!SR:Pinhead_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass - Pinhead", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Pinhead Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Pinhead Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62616, PM_RAWCALC, False)
            pri_ciExpr_58598_26_total = pri_ciExpr_58598_26_total + PM_OVERRIDE '!!SR:Pinhead_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Called only for a visible "Sandblast" glazing type. The arch sandblast lookup is keyed on
    ''' width, unlike its half moon counterpart, which uses height.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62630(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_27_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Sandblast Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Sandblast Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62625, PM_RAWCALC, False)
            pri_ciExpr_58598_27_total = pri_ciExpr_58598_27_total + PM_OVERRIDE '!!SR:Sandblast_Glass_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass - Sandblast", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Sandblast Glass", PM_OVERRIDE)
            Me.AddPricingHistory("Sandblast Glass", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62617, PM_RAWCALC, False)
            pri_ciExpr_58598_27_total = pri_ciExpr_58598_27_total + PM_OVERRIDE '!!SR:Sandblast_Glass_Price
        End If
    End Sub

    ''' <summary>
    ''' Reached only through the triple sealed plus Low E/Argon branch. It sets "Triple Thermo" to
    ''' 999998 and then to the arch triple LowE table value for the unit width.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R62740(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (True) Then
            Dim PM_OVERRIDE As Single = 0
            Dim PM_RAWCALC As Single = 0
            Dim pri_ciExpr_58598_94_total As Single = 0

            'Step 0: Base value
            PM_OVERRIDE = 999998 + PM_RAWCALC
            PM_RAWCALC = PM_OVERRIDE
            winPMC.SetPriceModValue("Triple Thermo", PM_OVERRIDE)
            Me.AddPricingHistory("Triple Thermo", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62738, PM_RAWCALC, False)
            pri_ciExpr_58598_94_total = pri_ciExpr_58598_94_total + PM_OVERRIDE '!!SR:Triple_Thermo_Price
            PM_OVERRIDE = winPMC.ContainingUnit.Width
            ' The table name is passed exactly as written, with no space before the hyphen. It
            ' must match the stored name for the lookup to find this table.
            PM_RAWCALC = DataAccess.LookupPricingDim("Transom Arch Glass- Triple LowE", "0", PM_OVERRIDE, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            PM_OVERRIDE = PM_RAWCALC
            winPMC.SetPriceModValue("Triple Thermo", PM_OVERRIDE)
            Me.AddPricingHistory("Triple Thermo", PM_OVERRIDE, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62739, PM_RAWCALC, False)
            pri_ciExpr_58598_94_total = pri_ciExpr_58598_94_total + PM_OVERRIDE '!!SR:Triple_Thermo_Price
        End If
    End Sub
#End If

End Class
