' Sets glass and base-price modifiers on a window's PriceModContainer for half-moon and arch
' transom units. Each glass routine first stores 999998 under its modifier name and logs it with
' AddPricingHistory. When its lookup step runs, it then replaces that value with a price from
' DataAccess.LookupPricingDim, keyed by a unit dimension and m_iPriceBookID, and logs again.
' GeneratePriceMods_PB7_R62928 drives the arch case: it evaluates two jamb-range custom
' conditions, caches each result on winProps, prices "Base Price" from any condition that holds,
' and then calls the arch glass routines chosen by the door panel answers. The routines share
' state through winPMC, the winProps condition caches and the pricing history; wsProps and gaProps
' are passed along but not read here.
Imports WeltaRia.Data
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports ZALDETIA.DataServices.PL
Imports ZALDETIA.DataServices.QO
Imports ZALDETIA.Utils

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Prices "Pinhead Glass" for a half-moon transom. The width lookup in "Transom Half Moon Glass
    ''' Pinhead" replaces the 999998 written first. Each write gets its own history entry, with
    ''' 64227 and then 64228 as the integer argument.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63221(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        ' The block always runs. fOldVal is set equal to fRet before each history call, so both
        ' value arguments of AddPricingHistory carry the same number, 999998 here.
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Pinhead Glass", fRet)
            AddPricingHistory("Pinhead Glass", fRet, iUnit, -1, -1, -1, "=", 64227, fOldVal, False)
            ' The width comes from the container's ContainingUnit and is only the lookup's
            ' dimension argument. What gets stored is the lookup result, not the width.
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass Pinhead", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Pinhead Glass", fRet)
            AddPricingHistory("Pinhead Glass", fRet, iUnit, -1, -1, -1, "=", 64228, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Same two-step pattern as the pinhead routine, for "Glue Chip Glass" with the half-moon glue
    ''' chip table and history integers 64225 and 64226.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63222(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Glue Chip Glass", fRet)
            AddPricingHistory("Glue Chip Glass", fRet, iUnit, -1, -1, -1, "=", 64225, fOldVal, False)
            ' If LookupPricingDim throws here, the modifier already holds 999998 from the earlier
            ' SetPriceModValue, and only the first history entry has been added.
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass Glue Chip", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Glue Chip Glass", fRet)
            AddPricingHistory("Glue Chip Glass", fRet, iUnit, -1, -1, -1, "=", 64226, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' "Grey Glass" uses the shared "Bronze Or Grey" half-moon table, as the bronze routine below
    ''' does. For equal widths both modifiers get the same price, stored under different names.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63223(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Grey Glass", fRet)
            AddPricingHistory("Grey Glass", fRet, iUnit, -1, -1, -1, "=", 64219, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Grey Glass", fRet)
            AddPricingHistory("Grey Glass", fRet, iUnit, -1, -1, -1, "=", 64220, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' "Low E Argon Glass" for a half-moon transom. Unlike the routines above, its lookup is gated
    ''' by a second condition.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63224(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Low E Argon Glass", fRet)
            AddPricingHistory("Low E Argon Glass", fRet, iUnit, -1, -1, -1, "=", 64207, fOldVal, False)
        End If
        ' The lookup replaces 999998 only when the energetic glass answer is exactly "Low E/Argon"
        ' and that question is visible. Otherwise the modifier keeps 999998, and only the 64207
        ' history entry exists.
        If winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass) Then
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass LowE Argon", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Low E Argon Glass", fRet)
            AddPricingHistory("Low E Argon Glass", fRet, iUnit, -1, -1, -1, "=", 64208, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' "Sandblast Glass" for a half-moon transom, following the same set-then-replace steps.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63225(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Sandblast Glass", fRet)
            AddPricingHistory("Sandblast Glass", fRet, iUnit, -1, -1, -1, "=", 64221, fOldVal, False)
            ' Unlike the other glass routines in this class, the lookup dimension here is the
            ' unit's Height. For a unit 40 wide and 20 high, 20 is passed to the sandblast table.
            fRet = winPMC.ContainingUnit.Height
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass Sandblast", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Sandblast Glass", fRet)
            AddPricingHistory("Sandblast Glass", fRet, iUnit, -1, -1, -1, "=", 64222, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' "Bronze Glass" for a half-moon transom. It reads the same "Bronze Or Grey" table as the grey
    ''' routine but logs with 64223 and 64224.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63226(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Bronze Glass", fRet)
            AddPricingHistory("Bronze Glass", fRet, iUnit, -1, -1, -1, "=", 64223, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Bronze Glass", fRet)
            AddPricingHistory("Bronze Glass", fRet, iUnit, -1, -1, -1, "=", 64224, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' "Triple Thermo" for a half-moon transom. As in the Low E routine, the table price is applied
    ''' only under the Low E/Argon condition; otherwise 999998 remains.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63227(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Triple Thermo", fRet)
            AddPricingHistory("Triple Thermo", fRet, iUnit, -1, -1, -1, "=", 64292, fOldVal, False)
        End If
        ' Only the energetic glass answer and its visibility are checked here. The glazing method
        ' is not tested, whereas the arch triple routine is reached only for "Triple Sealed Unit".
        If winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass) Then
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Half Moon Glass Triple LowE", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Triple Thermo", fRet)
            AddPricingHistory("Triple Thermo", fRet, iUnit, -1, -1, -1, "=", 64293, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Prices an arch transom. It first sets "Base Price" from a jamb-dependent table, then adds
    ''' glass modifiers by calling the arch glass routines below, depending on the glazing type,
    ''' energetic glass and glazing method answers. Every lookup uses the unit width.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62928(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The CFNotSet flag lets CustomCondition run at most once per winProps for this condition.
        ' This code only ever clears the flag, so later calls reuse the cached CF value even if
        ' the unit has changed since.
        If winProps.CFNotSet_isTopliteJamb55925 Then
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If
        Dim fRet As Single
        Dim fOldVal As Single
        ' If neither jamb condition holds, "Base Price" is not set here. If both hold, the second
        ' lookup overwrites the first, and the history keeps both entries (64106, then 64107).
        If winProps.CF_isTopliteJamb55925 Then
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch 5-9", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Base Price", fRet)
            AddPricingHistory("Base Price", fRet, iUnit, -1, -1, -1, "=", 64106, fOldVal, False)
        End If
        ' Same lazy evaluation and caching for the second jamb condition, which has its own flag
        ' and result field on winProps.
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If
        ' The "Transom Arch 9-12" table is used when this condition holds. Like the first
        ' base-price step, it stores the lookup result directly, without writing 999998
        ' beforehand.
        If winProps.CF_isTopliteJamb9261225 Then
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch 9-12", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Base Price", fRet)
            AddPricingHistory("Base Price", fRet, iUnit, -1, -1, -1, "=", 64107, fOldVal, False)
        End If
        ' Each glazing type test is an exact string match on the same answer, and each also
        ' requires the question to be visible. So at most one of the Bronze, Glue Chip, Grey,
        ' Pinhead and Sandblast routines runs per call.
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB7_R63214(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB7_R63215(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB7_R63216(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The Low E/Argon branch does not depend on the glazing type answer, so it can run
        ' alongside one of the tinted or textured routines. "Double Sealed Unit" leads here, and
        ' "Triple Sealed Unit" leads to the triple routine below. Any other method adds no
        ' energetic glass modifier.
        If winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass) AndAlso winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB7_R63217(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB7_R63218(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB7_R63219(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This test is exclusive with the double sealed test above, because the glazing method
        ' answer cannot equal both strings.
        If winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass) AndAlso winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB7_R63220(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Bronze Glass" reads "Transom Arch Glass - Bronze or Grey". This is the same table as
    ''' the arch grey routine, so equal widths give equal prices under different modifier names.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63214(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Bronze Glass", fRet)
            AddPricingHistory("Bronze Glass", fRet, iUnit, -1, -1, -1, "=", 64229, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Bronze Glass", fRet)
            AddPricingHistory("Bronze Glass", fRet, iUnit, -1, -1, -1, "=", 64230, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Glue Chip Glass": 999998 is logged with 64231, then replaced by the glue chip table
    ''' price logged with 64232.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63215(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Glue Chip Glass", fRet)
            AddPricingHistory("Glue Chip Glass", fRet, iUnit, -1, -1, -1, "=", 64231, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass - Glue Chip", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Glue Chip Glass", fRet)
            AddPricingHistory("Glue Chip Glass", fRet, iUnit, -1, -1, -1, "=", 64232, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Grey Glass" shares the bronze-or-grey table. Its history integers are 64237 and 64238.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63216(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Grey Glass", fRet)
            AddPricingHistory("Grey Glass", fRet, iUnit, -1, -1, -1, "=", 64237, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Grey Glass", fRet)
            AddPricingHistory("Grey Glass", fRet, iUnit, -1, -1, -1, "=", 64238, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Low E Argon Glass". It is reached only through the double-sealed branch of the arch
    ''' entry point, so it has no gate of its own, unlike the half-moon Low E routine.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63217(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Low E Argon Glass", fRet)
            AddPricingHistory("Low E Argon Glass", fRet, iUnit, -1, -1, -1, "=", 64235, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass - LowE Argon", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Low E Argon Glass", fRet)
            AddPricingHistory("Low E Argon Glass", fRet, iUnit, -1, -1, -1, "=", 64236, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Pinhead Glass": 999998 is logged with 64233, then replaced by the pinhead table price
    ''' logged with 64234.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63218(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Pinhead Glass", fRet)
            AddPricingHistory("Pinhead Glass", fRet, iUnit, -1, -1, -1, "=", 64233, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass - Pinhead", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Pinhead Glass", fRet)
            AddPricingHistory("Pinhead Glass", fRet, iUnit, -1, -1, -1, "=", 64234, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Sandblast Glass". Unlike the half-moon sandblast routine, it looks up by the unit's
    ''' Width.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63219(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Sandblast Glass", fRet)
            AddPricingHistory("Sandblast Glass", fRet, iUnit, -1, -1, -1, "=", 64239, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass - Sandblast", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Sandblast Glass", fRet)
            AddPricingHistory("Sandblast Glass", fRet, iUnit, -1, -1, -1, "=", 64240, fOldVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Arch "Triple Thermo". It is reached only when the energetic glass is Low E/Argon and the
    ''' glazing method is "Triple Sealed Unit".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63220(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fRet As Single
        Dim fOldVal As Single
        If True Then
            fOldVal = fRet
            fRet = 0
            fRet += 999998
            fOldVal = fRet
            winPMC.SetPriceModValue("Triple Thermo", fRet)
            AddPricingHistory("Triple Thermo", fRet, iUnit, -1, -1, -1, "=", 64290, fOldVal, False)
            fRet = winPMC.ContainingUnit.Width
            ' The table name is spelled "Glass-" without a space before the hyphen, unlike the
            ' other arch glass keys, and is passed to the lookup exactly as written.
            fRet = DataAccess.LookupPricingDim("Transom Arch Glass- Triple LowE", "0", fRet, 0, , m_iPriceBookID)
            fOldVal = fRet
            winPMC.SetPriceModValue("Triple Thermo", fRet)
            AddPricingHistory("Triple Thermo", fRet, iUnit, -1, -1, -1, "=", 64291, fOldVal, False)
        End If
    End Sub


End Class
