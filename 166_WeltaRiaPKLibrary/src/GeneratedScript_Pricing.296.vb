' Prices two transom shapes, the extended arch (R77101) and the ellipse (R77102), by looking up a
' width-based base price and then handing off to one glass routine per selected glazing option.
' Each dispatcher works out two jamb-range custom conditions only once, caching the result and a
' "not set" flag on the WindowInfo_PB9 object so that later calls for the same window reuse it.
' All prices are written by name into the shared PriceModContainer through SetPriceModValue. Each
' write is paired with an AddPricingHistory entry that carries its own record number. The answers
' to questions 63, 64 and 65 decide which glass routines run, and each glass routine here keys its
' table lookup on the containing unit's width.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Data
Imports WeltaRia.ProgressTracker
Imports System.Windows.Forms

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77101(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Works the condition out lazily. CFNotSet starts the cached CF value off as unknown, and
        ' once it is cleared the stored result is reused by R77101 and R77102 for this same
        ' window.
        If winProps.CFNotSet_isTopliteJamb55925 Then
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' The flag must be cleared after the assignment; if it is left set, CustomCondition
            ' runs again on every pricing pass for this window.
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If
        Dim fUnitSize As Single
        Dim fPrice As Single
        ' If this range and the 9.26-12.25 range below both hold, both blocks write "Base Price"
        ' and the second block is the last write. If neither holds, this routine sets no base
        ' price at all.
        If winProps.CF_isTopliteJamb55925 Then
            fUnitSize = winPMC.ContainingUnit.Width
            ' The containing unit's width is the lookup key into the named dimension table, and
            ' the table is read from the current price book m_iPriceBookID.
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch 5-9", "0", fUnitSize, 0, , m_iPriceBookID)
            ' The width is no longer used after the lookup, so fUnitSize is reused to carry the
            ' found price into the history entry. For example, a lookup that returns 420 logs 420
            ' as both the price and the size argument.
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            ' 77939 marks this history entry as the 5-9 base price. The 9-12 block below logs
            ' 77940 so that the two can be told apart.
            AddPricingHistory("Base Price", fPrice, iUnit, , , , , 77939, fUnitSize)
        End If
        ' Same lazy, cache-once pattern as above, but for the second jamb range, which has its own
        ' independent pair of cached flags.
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If
        ' Only the table name and the history record number differ from the 5-9 block above.
        If winProps.CF_isTopliteJamb9261225 Then
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch 9-12", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, , , , , 77940, fUnitSize)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Bronze ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            ' Question 63 holds a single answer string, so at most one of the Bronze, Glue Chip,
            ' Grey, Pinhead and Sandblast branches can match on any call. Each branch also
            ' requires the question to be visible, so a stale hidden answer adds no charge.
            GeneratePriceMods_PB9_R77122(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Glue Chip ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77123(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Grey ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77124(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingMethod = Double Sealed Unit  /  DoorPanel_EnergeticGlass = Low E/Argon ***** /
        If winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) AndAlso winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) Then
            ' This branch keys on questions 64 and 65 and not on 63, so it can run alongside one
            ' of the glass-type branches. It writes a different price-mod name ("Low E Argon
            ' Glass"), so it does not collide with them.
            GeneratePriceMods_PB9_R77125(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Pinhead ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77126(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_EnergeticGlass = Low E/Argon  /  DoorPanel_StandardGlazingMethod = Triple Sealed Unit ***** /
        If winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) AndAlso winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) Then
            ' This branch cannot run together with the Double Sealed Unit branch above, because
            ' question 64 can equal only one of the two strings. Each of them writes a different
            ' price-mod name.
            GeneratePriceMods_PB9_R77127(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Sandblast ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77128(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77122(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        ' The condition is the literal True, so the block runs on every call. Whether the routine
        ' is reached at all is decided by the caller's answer checks.
        If True Then
            fUnitSize = 0
            ' fUnitSize ends at 999998 (0 plus 999998). That value is stored as the Bronze Glass
            ' charge and logged under 78229 before the width lookup below writes again.
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Bronze Glass", fPrice)
            ' The history entry is written with 999998 as both the price and the size, before the
            ' table price is known.
            AddPricingHistory("Bronze Glass", fPrice, iUnit, , , , , 78229, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            ' Bronze and Grey share one lookup table, so for the same width both glasses come out
            ' at the same price.
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            ' This writes "Bronze Glass" a second time, now with the price found in the table, and
            ' it is logged under 78230, separately from the 78229 entry above.
            winPMC.SetPriceModValue("Bronze Glass", fPrice)
            AddPricingHistory("Bronze Glass", fPrice, iUnit, , , , , 78230, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This routine repeats the Bronze sequence for Glue Chip glass, using its own table and
    ''' history records 78231 and 78232.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77123(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Glue Chip Glass", fPrice)
            AddPricingHistory("Glue Chip Glass", fPrice, iUnit, , , , , 78231, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Glue Chip", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Glue Chip Glass", fPrice)
            AddPricingHistory("Glue Chip Glass", fPrice, iUnit, , , , , 78232, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' R77124 reads the same "Bronze or Grey" table as R77122 but writes the "Grey Glass" name. A
    ''' change to the shared table therefore moves both charges.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77124(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Grey Glass", fPrice)
            AddPricingHistory("Grey Glass", fPrice, iUnit, , , , , 78233, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            ' For a given width this lookup returns the same number as the Bronze routine's
            ' lookup, because the table name is identical.
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Grey Glass", fPrice)
            AddPricingHistory("Grey Glass", fPrice, iUnit, , , , , 78234, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' The dispatcher reaches this routine only when question 64 is Double Sealed Unit and question
    ''' 65 is Low E/Argon, both visible. It logs records 78235 and 78236.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77125(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
            AddPricingHistory("Low E Argon Glass", fPrice, iUnit, , , , , 78235, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - LowE Argon", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
            AddPricingHistory("Low E Argon Glass", fPrice, iUnit, , , , , 78236, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This is the Pinhead counterpart of the glass-type routines above, using the Pinhead table
    ''' and records 78237 and 78238.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77126(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Pinhead Glass", fPrice)
            AddPricingHistory("Pinhead Glass", fPrice, iUnit, , , , , 78237, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Pinhead", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Pinhead Glass", fPrice)
            AddPricingHistory("Pinhead Glass", fPrice, iUnit, , , , , 78238, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This routine is reached for a Triple Sealed Unit with Low E/Argon. It writes the name
    ''' "Triple Thermo" instead of a glass name, so the charge sits under a name separate from "Low
    ''' E Argon Glass".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77127(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Triple Thermo", fPrice)
            AddPricingHistory("Triple Thermo", fPrice, iUnit, , , , , 78239, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            ' Only the Triple LowE table is used here. The double-unit LowE Argon table plays no
            ' part in this charge.
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Triple LowE", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Triple Thermo", fPrice)
            AddPricingHistory("Triple Thermo", fPrice, iUnit, , , , , 78240, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This is the Sandblast routine, the last glass routine for the extended arch. It uses records
    ''' 78241 and 78242.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77128(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Sandblast Glass", fPrice)
            AddPricingHistory("Sandblast Glass", fPrice, iUnit, , , , , 78241, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Sandblast", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Sandblast Glass", fPrice)
            AddPricingHistory("Sandblast Glass", fPrice, iUnit, , , , , 78242, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' R77102 mirrors R77101 for the ellipse transom. It has the same two jamb conditions, the same
    ''' cache flags and the same answer checks, but it uses the Ellipse tables and a separate set of
    ''' glass routines.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77102(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' These are the same cached flags that R77101 uses. Whichever of the two dispatchers runs
        ' first for a window decides when CustomCondition is evaluated, and the other one reads
        ' the stored result.
        If winProps.CFNotSet_isTopliteJamb55925 Then
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If
        Dim fUnitSize As Single
        Dim fPrice As Single
        If winProps.CF_isTopliteJamb55925 Then
            fUnitSize = winPMC.ContainingUnit.Width
            ' 77941 and 77942 below are the ellipse's base-price history records, kept separate
            ' from the arch's 77939 and 77940.
            fPrice = DataAccess.LookupPricingDim("Transom Ellipse 5-9", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, , , , , 77941, fUnitSize)
        End If
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If
        ' As in R77101, the 9-12 block comes after the 5-9 block, so if both conditions hold, its
        ' "Base Price" write is the later one.
        If winProps.CF_isTopliteJamb9261225 Then
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Ellipse 9-12", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, , , , , 77942, fUnitSize)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Bronze ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            ' The order of the answer checks differs from R77101 (Grey comes before Glue Chip),
            ' but question 63 can match only one string, so the order does not change which single
            ' glass-type routine runs.
            GeneratePriceMods_PB9_R77129(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Grey ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77130(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Glue Chip ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77131(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingMethod = Double Sealed Unit  /  DoorPanel_EnergeticGlass = Low E/Argon ***** /
        If winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) AndAlso winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) Then
            ' As in the arch dispatcher, the Double Sealed Unit and Triple Sealed Unit branches
            ' exclude each other through question 64. Either one can combine with a glass-type
            ' branch.
            GeneratePriceMods_PB9_R77132(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Pinhead ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77133(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingMethod = Triple Sealed Unit  /  DoorPanel_EnergeticGlass = Low E/Argon ***** /
        If winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) AndAlso winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) Then
            ' The checks are listed method-first here, unlike in R77101. Because every operand is
            ' a plain comparison or an IsVisible call joined by AndAlso, the branch is taken for
            ' the same set of answers.
            GeneratePriceMods_PB9_R77134(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '/ ***** DoorPanel_StandardGlazingType = Sandblast ***** /
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            GeneratePriceMods_PB9_R77135(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' This is the ellipse Bronze routine. It writes the same 999998-then-lookup sequence as the
    ''' arch version, under records 78243 and 78244.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77129(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Bronze Glass", fPrice)
            AddPricingHistory("Bronze Glass", fPrice, iUnit, , , , , 78243, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            ' The ellipse Bronze and Grey routines share this table, just as the arch Bronze and
            ' Grey routines share theirs.
            fPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Bronze Glass", fPrice)
            AddPricingHistory("Bronze Glass", fPrice, iUnit, , , , , 78244, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This is the ellipse Grey routine, with records 78245 and 78246. For the same width it yields
    ''' the Bronze routine's price, because the lookup table is the same.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77130(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Grey Glass", fPrice)
            AddPricingHistory("Grey Glass", fPrice, iUnit, , , , , 78245, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Grey Glass", fPrice)
            AddPricingHistory("Grey Glass", fPrice, iUnit, , , , , 78246, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This is the ellipse Glue Chip routine, with records 78247 and 78248 and its own Glue Chip
    ''' table.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77131(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Glue Chip Glass", fPrice)
            AddPricingHistory("Glue Chip Glass", fPrice, iUnit, , , , , 78247, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Glue Chip", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Glue Chip Glass", fPrice)
            AddPricingHistory("Glue Chip Glass", fPrice, iUnit, , , , , 78248, fUnitSize)
        End If
    End Sub

    ''' <summary>
    ''' This is the ellipse Low E Argon routine for double sealed units. It writes "Low E Argon
    ''' Glass" and logs records 78249 and 78250.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77132(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fUnitSize As Single
        Dim fPrice As Single
        If True Then
            fUnitSize = 0
            fUnitSize += 999998
            fPrice = fUnitSize
            winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
            AddPricingHistory("Low E Argon Glass", fPrice, iUnit, , , , , 78249, fUnitSize)
            fUnitSize = winPMC.ContainingUnit.Width
            ' The charge comes from the ellipse LowE Argon table, keyed on the containing unit's
            ' width and read from the current price book.
            fPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - LowE Argon", "0", fUnitSize, 0, , m_iPriceBookID)
            fUnitSize = fPrice
            winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
            AddPricingHistory("Low E Argon Glass", fPrice, iUnit, , , , , 78250, fUnitSize)
        End If
    End Sub

End Class
