' Prices two transom shapes for a window unit: each shape's rule method picks a base price by jamb
' range and then dispatches to one glass rule method per matching glazing answer. Both shape
' methods read jamb conditions that are evaluated once and cached on the shared winProps, so
' whichever method runs first for a window decides the cached result the other sees. Each glass
' method writes its modifier twice: first a fixed figure, then a width-based table lookup, and
' logs both steps to pricing history under separate rule numbers. Every step reads the unit width
' from winPMC and writes into that same container.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62485"
    ''' <summary>
    ''' Prices the extended-arch transom: sets "Base Price" from a width lookup chosen by jamb
    ''' range, then calls the glass rule methods whose question answers match. wsProps and gaProps
    ''' are only passed through to the glass methods.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62485(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Holds a copy of each formula result so that AddPricingHistory receives it as its
        ' parameter argument alongside the value.
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        With winProps
            ' The NotSet flag guards a lazy cache on winProps. CustomCondition runs only when the
            ' flag is still set, and clearing the flag afterwards makes later checks reuse
            ' CF_isTopliteJamb55925. R62486 reads the same pair of fields, so the flag must be
            ' cleared after the result is stored, never before.
            If .CFNotSet_isTopliteJamb55925 Then
                .CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                .CFNotSet_isTopliteJamb55925 = False
            End If
            ' The two jamb checks are independent Ifs, not ElseIf. If both conditions were true,
            ' both branches would set "Base Price" in turn and write two history entries.
            If .CF_isTopliteJamb55925 Then
                ' The unit's width is the key for the dimension lookup. Assigning it to a Single
                ' converts it to the type the lookup result is stored in.
                Dim dblFormulaResult As Single = winPMC.ContainingUnit.Width
                ' The "5-9" table name matches the 5.5 to 9.25 jamb condition checked above. Only
                ' the width varies between calls; the "0" key and the two zeros are fixed for this
                ' rule.
                dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch 5-9", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
                _dblCustomCondParam = dblFormulaResult
                winPMC.SetPriceModValue("Base Price", dblFormulaResult)
                ' Records the step under rule number 36103 with the "=" operator. The result is
                ' passed twice, once as the value and once as the parameter copy.
                AddPricingHistory("Base Price", dblFormulaResult, iUnit, -1, -1, -1, "=", 36103, _dblCustomCondParam, False)
            End If
            ' Same lazy-cache pattern as above for the 9.26 to 12.25 range. The flags are stored
            ' separately, so each range is evaluated at most once per winProps until something
            ' resets its NotSet flag.
            If .CFNotSet_isTopliteJamb9261225 Then
                .CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                .CFNotSet_isTopliteJamb9261225 = False
            End If
            ' For example, when only this range holds, "Base Price" comes from "Transom Extended
            ' Arch 9-12" for the unit width and is logged as rule 62589.
            If .CF_isTopliteJamb9261225 Then
                Dim dblFormulaResult As Single = winPMC.ContainingUnit.Width
                dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch 9-12", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
                _dblCustomCondParam = dblFormulaResult
                winPMC.SetPriceModValue("Base Price", dblFormulaResult)
                AddPricingHistory("Base Price", dblFormulaResult, iUnit, -1, -1, -1, "=", 62589, _dblCustomCondParam, False)
            End If
            ' Each glass rule runs only when its answer matches and its question is visible, so a
            ' hidden question's leftover answer adds no charge. QV49 holds one string, so at most
            ' one of the Bronze, Glue Chip, Grey, Pinhead and Sandblast branches can run per call.
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62647(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62649(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62648(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' The double-sealed Low E rule needs both the glazing method and the energetic glass
            ' answers, and both questions must be visible. The triple-sealed branch below tests
            ' the same Low E answer with "Triple Sealed Unit", so the two branches exclude each
            ' other.
            If .QV50_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(.Q50_DoorPanel_StandardGlazingMethod) AndAlso .QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(.Q51_DoorPanel_EnergeticGlass) Then
                GeneratePriceMods_PB4_R62650(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62651(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' The condition order differs from the double-sealed branch, but AndAlso is still
            ' all-or-nothing, so this fires only when Low E/Argon and Triple Sealed Unit are both
            ' chosen and both questions are visible.
            If .QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(.Q51_DoorPanel_EnergeticGlass) AndAlso .QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(.Q50_DoorPanel_StandardGlazingMethod) Then
                GeneratePriceMods_PB4_R62737(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62652(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End With
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62647 -- Rule 62641"
    ''' <summary>
    ''' Bronze glass for the extended-arch transom. The guard flag is set to True just before it is
    ''' tested, so the body always runs once this method is called; the matching answer was already
    ''' checked by the caller.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62647(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            ' The first value for "Bronze Glass" is a fixed figure added to zero. It is set and
            ' logged under rule 62641 before the lookup step below runs.
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Bronze Glass", dblFormulaResult)
            AddPricingHistory("Bronze Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62641, _dblCustomCondParam, False)
            ' The second step reuses the same variable, replacing the fixed figure with the unit
            ' width before the lookup.
            dblFormulaResult = winPMC.ContainingUnit.Width
            ' Bronze and Grey read the same "Bronze or Grey" table, so for a given width both give
            ' the same figure. They differ only in the modifier name and the history rule numbers.
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Bronze Glass", dblFormulaResult)
            ' Both steps for "Bronze Glass" stay in the pricing history: 62641 for the fixed
            ' figure and 62635 for the looked-up one. Whatever SetPriceModValue does with a
            ' repeated name decides which value is kept.
            AddPricingHistory("Bronze Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62635, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62649 -- Rule 62643"
    ''' <summary>
    ''' Glue Chip glass for the extended arch, following the same two-step pattern: the fixed figure
    ''' is logged as rule 62643, then the width lookup from the Glue Chip table is logged as rule
    ''' 62637.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62649(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Glue Chip Glass", dblFormulaResult)
            AddPricingHistory("Glue Chip Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62643, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Glue Chip", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Glue Chip Glass", dblFormulaResult)
            AddPricingHistory("Glue Chip Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62637, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62648 -- Rule 62642"
    ''' <summary>
    ''' Grey glass for the extended arch. Its structure matches the Bronze method, but it writes
    ''' "Grey Glass" and logs rules 62642 and 62636.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62648(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Grey Glass", dblFormulaResult)
            AddPricingHistory("Grey Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62642, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            ' Same shared table as the Bronze method. For example, a Grey unit of any given width
            ' gets the figure a Bronze unit of that width would get, stored under a different
            ' modifier name.
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Grey Glass", dblFormulaResult)
            AddPricingHistory("Grey Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62636, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62650 -- Rule 62644"
    ''' <summary>
    ''' Low E Argon glass for the extended arch, reached only from the double-sealed branch. It logs
    ''' the fixed figure as rule 62644 and the "LowE Argon" table result as 62638.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62650(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Low E Argon Glass", dblFormulaResult)
            AddPricingHistory("Low E Argon Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62644, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - LowE Argon", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Low E Argon Glass", dblFormulaResult)
            AddPricingHistory("Low E Argon Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62638, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62651 -- Rule 62645"
    ''' <summary>
    ''' Pinhead glass for the extended arch: "Pinhead Glass" is set from the fixed figure (rule
    ''' 62645), then from the Pinhead width table (rule 62639).
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62651(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Pinhead Glass", dblFormulaResult)
            AddPricingHistory("Pinhead Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62645, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Pinhead", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Pinhead Glass", dblFormulaResult)
            AddPricingHistory("Pinhead Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62639, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62737 -- Rule 62735"
    ''' <summary>
    ''' Triple-sealed Low E glass for the extended arch. This writes the "Triple Thermo" modifier,
    ''' not "Low E Argon Glass", so it and the double-sealed rule never share a modifier name.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62737(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Triple Thermo", dblFormulaResult)
            AddPricingHistory("Triple Thermo", dblFormulaResult, iUnit, -1, -1, -1, "=", 62735, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            ' The table name says "Triple LowE". The history entries are 62735 for the fixed
            ' figure and 62736 for this lookup, the one pair here whose second number is higher
            ' than the first.
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Triple LowE", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Triple Thermo", dblFormulaResult)
            AddPricingHistory("Triple Thermo", dblFormulaResult, iUnit, -1, -1, -1, "=", 62736, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62652 -- Rule 62646"
    ''' <summary>
    ''' Sandblast glass for the extended arch: the fixed figure is logged as rule 62646, then the
    ''' Sandblast width lookup as rule 62640, both under "Sandblast Glass".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62652(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Sandblast Glass", dblFormulaResult)
            AddPricingHistory("Sandblast Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62646, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Sandblast", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Sandblast Glass", dblFormulaResult)
            AddPricingHistory("Sandblast Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62640, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62486"
    ''' <summary>
    ''' Prices the ellipse transom the same way as the extended-arch method: a jamb-range base price
    ''' from the "Transom Ellipse" tables, then glass rule methods chosen by answer. Only the table
    ''' names, history rule numbers and called methods differ.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62486(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        With winProps
            ' This reads and fills the same cached jamb fields as the extended-arch method. If
            ' that method already ran for this winProps, CustomCondition is not called again here,
            ' even with a different winPMC.
            If .CFNotSet_isTopliteJamb55925 Then
                .CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                .CFNotSet_isTopliteJamb55925 = False
            End If
            ' For example, with the 5.5 to 9.25 jamb, "Base Price" comes from "Transom Ellipse
            ' 5-9" for the unit width and is logged as rule 36098. The 9.26 to 12.25 range uses
            ' "Transom Ellipse 9-12" and rule 62590.
            If .CF_isTopliteJamb55925 Then
                Dim dblFormulaResult As Single = winPMC.ContainingUnit.Width
                dblFormulaResult = DataAccess.LookupPricingDim("Transom Ellipse 5-9", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
                _dblCustomCondParam = dblFormulaResult
                winPMC.SetPriceModValue("Base Price", dblFormulaResult)
                AddPricingHistory("Base Price", dblFormulaResult, iUnit, -1, -1, -1, "=", 36098, _dblCustomCondParam, False)
            End If
            If .CFNotSet_isTopliteJamb9261225 Then
                .CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                .CFNotSet_isTopliteJamb9261225 = False
            End If
            If .CF_isTopliteJamb9261225 Then
                Dim dblFormulaResult As Single = winPMC.ContainingUnit.Width
                dblFormulaResult = DataAccess.LookupPricingDim("Transom Ellipse 9-12", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
                _dblCustomCondParam = dblFormulaResult
                winPMC.SetPriceModValue("Base Price", dblFormulaResult)
                AddPricingHistory("Base Price", dblFormulaResult, iUnit, -1, -1, -1, "=", 62590, _dblCustomCondParam, False)
            End If
            ' The dispatch order here is Bronze, Grey, then Glue Chip, which differs from the
            ' extended-arch method. Since at most one QV49 answer can match, the order does not
            ' change which glass rule runs.
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62665(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62666(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62667(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV50_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(.Q50_DoorPanel_StandardGlazingMethod) AndAlso .QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(.Q51_DoorPanel_EnergeticGlass) Then
                GeneratePriceMods_PB4_R62668(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62669(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' As in the extended-arch method, the triple-sealed check excludes the double-sealed
            ' one because it tests a different QV50 answer.
            If .QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(.Q51_DoorPanel_EnergeticGlass) AndAlso .QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(.Q50_DoorPanel_StandardGlazingMethod) Then
                GeneratePriceMods_PB4_R62734(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If .QV49_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(.Q49_DoorPanel_StandardGlazingType) Then
                GeneratePriceMods_PB4_R62670(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End With
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62665 -- Rule 62659"
    ''' <summary>
    ''' Bronze glass for the ellipse transom: a fixed figure logged as rule 62659, then the "Transom
    ''' Ellipse Glass - Bronze or Grey" lookup logged as rule 62653.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62665(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Bronze Glass", dblFormulaResult)
            AddPricingHistory("Bronze Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62659, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            ' The ellipse glass tables are separate from the extended-arch ones, so the same width
            ' can give different figures for the two shapes.
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Bronze Glass", dblFormulaResult)
            AddPricingHistory("Bronze Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62653, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62666 -- Rule 62660"
    ''' <summary>
    ''' Grey glass for the ellipse transom. It shares its lookup table with the ellipse Bronze
    ''' method and logs rules 62660 and 62654 under "Grey Glass".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62666(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Grey Glass", dblFormulaResult)
            AddPricingHistory("Grey Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62660, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Grey Glass", dblFormulaResult)
            AddPricingHistory("Grey Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62654, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62667 -- Rule 62661"
    ''' <summary>
    ''' Glue Chip glass for the ellipse transom: the fixed figure is logged as rule 62661, then the
    ''' Glue Chip ellipse table result as rule 62655.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62667(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Glue Chip Glass", dblFormulaResult)
            AddPricingHistory("Glue Chip Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62661, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Ellipse Glass - Glue Chip", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Glue Chip Glass", dblFormulaResult)
            AddPricingHistory("Glue Chip Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62655, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

#Region "Price Model Rule function: GeneratePriceMods_PB4_R62668 -- Rule 62662"
    ''' <summary>
    ''' Low E Argon glass for the ellipse transom, called only when the double-sealed and Low
    ''' E/Argon answers both match and both questions are visible.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62668(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim _dblCustomCondParam As Single
        Dim _bCustomCondVal As Boolean
        _bCustomCondVal = True
        If _bCustomCondVal Then
            Dim dblFormulaResult As Single
            dblFormulaResult = 0.0F
            dblFormulaResult += 999998
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Low E Argon Glass", dblFormulaResult)
            AddPricingHistory("Low E Argon Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62662, _dblCustomCondParam, False)
            dblFormulaResult = winPMC.ContainingUnit.Width
            ' The lookup uses the unit width from winPMC's containing unit, like every other glass
            ' rule in this class.
            dblFormulaResult = DataAccess.LookupPricingDim("Transom Ellipse Glass - LowE Argon", "0", dblFormulaResult, 0, 0, m_iPriceBookID)
            _dblCustomCondParam = dblFormulaResult
            winPMC.SetPriceModValue("Low E Argon Glass", dblFormulaResult)
            ' The fixed figure was logged as rule 62662; this logs the table figure as 62656. The
            ' pricing history for this modifier therefore holds both entries in call order.
            AddPricingHistory("Low E Argon Glass", dblFormulaResult, iUnit, -1, -1, -1, "=", 62656, _dblCustomCondParam, False)
        End If
    End Sub
#End Region

End Class
