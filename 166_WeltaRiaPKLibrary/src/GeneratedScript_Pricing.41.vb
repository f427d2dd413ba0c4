Option Strict Off
Option Explicit On

Imports WeltaRia.PK35.PKConstants
Imports WeltaRia.Interface
Imports WeltaRia.Data
Imports WeltaRia.PK135.PricingCommon

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
	''' <summary>
	''' Runs every pricing rule for one unit in price book 4. Rules write named values into winPMC,
	''' and later rules can replace or scale what earlier ones wrote, so the order of the blocks
	''' below affects the price.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB4_R59408(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim cTempSum As Single
        ' Each Hinged / non-Hinged pair below tests the same product type with = and <>, so
        ' exactly one rule of each pair runs.
        If (winProps.iPType <> ProductTypes.Hinged) Then
            'Condition - Determine whether input data needs to be inserted over min window size  - Generate - PriceMods - PB4 - R60212 [condition type: direct]
            GeneratePriceMods_PB4_R60212(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.Hinged) Then
            'Condition - Low-E Argon for Hinged - generate - Pricemods - PB4 - R60103 [condition type: tieback]
            GeneratePriceMods_PB4_R60103(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Series 5 and 6 are also the series that the Low-E test in R60212 excludes.
        If (winProps.iSeriesID = 5) _
                    OrElse (winProps.iSeriesID = 6) Then
            'Condition - is this slider - generate - Pricemods - PB4 - R59562 [condition type: direct]
            GeneratePriceMods_PB4_R59562(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iSeriesID = 2) _
                    OrElse (winProps.iSeriesID = 19) Then
            'Condition - Blinds for Slider - generate - Pricemods - PB4 - R56136 [condition type: direct]
            GeneratePriceMods_PB4_R56136(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
		' The custom condition is evaluated at most once per window, and the CFNotSet flag keeps
		' the result in CF_IsTypicalGrillePattern. This must stay ahead of the next test, which
		' reads that stored value.
		If gaProps.iGAI <> 0 Then
			If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                        New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsTypicalGrillePattern = False
			End If
		End If
        ' AndAlso short-circuits, so the stored flag is only read when iGAI is nonzero, the same
        ' case in which it was filled above. Grille ids 6, 7, 8 and 10 never get this rule.
        If (gaProps.iGAI <> 0) _
                    AndAlso winProps.CF_IsTypicalGrillePattern _
                    AndAlso (gaProps.iGAI <> 6) _
                    AndAlso (gaProps.iGAI <> 7) _
                    AndAlso (gaProps.iGAI <> 8) _
                    AndAlso (gaProps.iGAI <> 10) Then
            'Condition - Prairie & Crossbar for Slider - generate - Pricemods - PB4 - R59365 [condition type: direct]
            GeneratePriceMods_PB4_R59365(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A flat charge: 0 + 32 gives 32, stored with "=" so it replaces any earlier Security Bar
        ' value. cTempSum carries the rule's own amount into the history.
        If (winProps.QV17_Hardware_SecurityBarAnswer = "Security Bar") Then
            'Condition - Security Bar - generate - Pricemods - PB4 - R59401 [condition type: direct]
            Dim PM_59401 As Single = 0 'NO_NULLS
            PM_59401 = PM_59401 + 32
            cTempSum = PM_59401
            Dim PM_58828 As Single
            PM_58828 = PM_59401 'NO_NULLS
            winPMC.SetPriceModValue("Security Bar", PM_58828)
            Me.AddPricingHistory("Security Bar", PM_58828, iUnit, , , , "=", 59401, cTempSum, False)
        End If
        ' The answer alone is not enough; the Footlock question must also be visible.
        If (winProps.QV18_Hardware_FootlockAnswer = "Footlock") AndAlso Me.IsVisible(winProps.Q18_Hardware_Footlock) Then
            'Condition - Foot Lock for Slider - generate - Pricemods - PB4 - R59402 [condition type: direct]
            Dim PM_59402 As Single = 0 'NO_NULLS
            PM_59402 = PM_59402 + 32
            cTempSum = PM_59402
            Dim PM_58829 As Single
            PM_58829 = PM_59402 'NO_NULLS
            winPMC.SetPriceModValue("Footlock", PM_58829)
            Me.AddPricingHistory("Footlock", PM_58829, iUnit, , , , "=", 59402, cTempSum, False)
        End If
        ' This must run after the flat Footlock charge above, because it doubles whatever Footlock
        ' holds, e.g. 32 becomes 64. It does not test the footlock answer, so an awning is scaled
        ' from whatever value the container already holds under that name. The history records "x"
        ' with cTempSum 2, the factor rather than the result.
        If (winProps.iPType = ProductTypes.Awning) Then
            'Condition - Foot Lock for Awning - generate - Pricemods - PB4 - R59403 [condition type: direct]
            Dim PM_59403 As Single = 0 'NO_NULLS
            PM_59403 = PM_59403 + 2
            cTempSum = PM_59403
            PM_59403 = PM_59403 * winPMC.GetPriceModValue("Footlock")
            winPMC.SetPriceModValue("Footlock", PM_59403)
            Me.AddPricingHistory("Footlock", PM_59403, iUnit, , , , "x", 59403, cTempSum, False)
        End If
        If (winProps.iPType <> ProductTypes.Hinged) Then
            'Condition - check input data under min window size 3:6 - Generate - PriceMods - PB4 - R60214 [condition type: direct]
            GeneratePriceMods_PB4_R60214(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.Hinged) Then
            'Condition - Full Sash Screen for Hinged - generate - Pricemods - PB4 - R60141 [condition type: tieback]
            GeneratePriceMods_PB4_R60141(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType <> ProductTypes.Hinged) Then
            'Condition - check window size 3:6 Screen for Non-Hinged - Generate - PriceMods - PB4 - R60215 [condition type: direct]
            GeneratePriceMods_PB4_R60215(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.Hinged) Then
            'Condition - check window size 3:6 Screen for Hinged - generate - Pricemods - PB4 - R60149 [condition type: tieback]
            GeneratePriceMods_PB4_R60149(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType <> ProductTypes.Hinged) Then
            'Condition - check window size 36 tall screen for Non-Hinged - Generate - PriceMods - PB4 - R60216 [condition type: direct]
            GeneratePriceMods_PB4_R60216(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.Hinged) Then
            'Condition - check window size 36 tall screen for Hinged - Generate - PriceMods - PB4 - R60160 [condition type: tieback]
            GeneratePriceMods_PB4_R60160(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV22_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            'Condition - Rough Opening Add-Long Jamb without Mull for slider - generate - Pricemods - PB4 - R59393 [condition type: direct]
            GeneratePriceMods_PB4_R59393(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType <> ProductTypes.Hinged) Then
            'Condition - side hinged door screen not allowed for non-hinged - Generate - PriceMods - PB4 - R60218 [condition type: direct]
            GeneratePriceMods_PB4_R60218(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.Hinged) Then
            'Condition - Full Sash Screen not allowed for SHD (Tie back to 3_6) - generate - Pricemods - PB4 - R60193 [condition type: tieback]
            GeneratePriceMods_PB4_R60193(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType <> ProductTypes.Hinged) Then
            'Condition - Non-Hinged Not Allowed - Generate - PriceMods - PB4 - R60219 [condition type: direct]
            GeneratePriceMods_PB4_R60219(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.Hinged) Then
            'Condition - Not Allowed for SHD (tie back to 3040) - Generate - PriceMods - PB4 - R60200 [condition type: tieback]
            GeneratePriceMods_PB4_R60200(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Runs after the flat 32 Security Bar step, so anything this writes to Security Bar takes
        ' precedence for series 2, 19 and 4.
        If (winProps.iSeriesID = 2) _
                    OrElse (winProps.iSeriesID = 19) _
                    OrElse (winProps.iSeriesID = 4) Then
            'Condition - Security Bar - generate - Pricemods - PB4 - R59400 [condition type: direct]
            GeneratePriceMods_PB4_R59400(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Runs after the Awning doubling, so any Footlock value written here is not scaled by it.
        If (winProps.iSeriesID = 4) Then
            'Condition - footlock SL Series - generate - Pricemods - PB4 - R56131 [condition type: direct]
            GeneratePriceMods_PB4_R56131(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Round Top and Cambered Top doors, and the colours White #141, Cream White #137 and
        ' Unanswered, are left out of this colour rule.
        If (winProps.QV2_Garden_DoorModelAnswer <> "Round Top") _
                    AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Cambered Top") _
                    AndAlso (winProps.QV27_BaseColor_BaseColorAnswer <> "White #141") _
                    AndAlso (winProps.QV27_BaseColor_BaseColorAnswer <> "Unanswered") _
                    AndAlso (winProps.QV27_BaseColor_BaseColorAnswer <> "Cream White #137") Then
            'Condition - window size price decrease x 0.98 for certain colors - generate - Pricemods - PB4 - R59474 [condition type: direct]
            GeneratePriceMods_PB4_R59474(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This applies only to Tan or Kaki, and only while the base colour question is visible.
        If ((winProps.QV27_BaseColor_BaseColorAnswer = "Tan") _
                    AndAlso Me.IsVisible(winProps.Q27_BaseColor_BaseColor)) _
                    OrElse ((winProps.QV27_BaseColor_BaseColorAnswer = "Kaki") _
                    AndAlso Me.IsVisible(winProps.Q27_BaseColor_BaseColor)) Then
            'Condition - Letter Color Surcharge - generate - Pricemods - PB4 - R59499 [condition type: direct]
            GeneratePriceMods_PB4_R59499(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
	End Sub
	
	''' <summary>
	''' Glass options for non-hinged units. Low E Argon Glass is set to 0 first, so this rule always
	''' leaves a value: 0 unless the Low-E lookup below replaces it.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB4_R60212(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim cTempSum As Single
        Dim lngPriceDimID As Long
        Dim errCode As PricingReturnCodes
        Dim sTemp As String
        Dim iTemp As Integer
        Dim sSelectionID As String
        Dim bIsPropVisible As Boolean
		If True Then
            'Condition - Global Dim Price - generate - Pricemods - PB4 - R61319 [condition type: direct]
            Dim PM_61319 As Single = 0 'NO_NULLS
            cTempSum = PM_61319
            Dim PM_60213 As Single
            PM_60213 = PM_61319 'NO_NULLS
            winPMC.SetPriceModValue("Low E Argon Glass", PM_60213)
            Me.AddPricingHistory("Low E Argon Glass", PM_60213, iUnit, , , , "=", 61319, cTempSum, False)
        End If
        ' The Low-E test is a case-insensitive substring match, so "Bronze, Low-E/Argon" and
        ' "Grey, Low-E/Argon" also get this charge on top of their tint charge.
        ' String.IsNullOrEmpty keeps IndexOf from being called on a null answer. Series 5 and 6
        ' and the arched door models are excluded.
        If (winProps.iSeriesID <> 5) _
                    AndAlso (winProps.iSeriesID <> 6) _
                    AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Cambered Top") _
                    AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Round Top") _
                    AndAlso (Not String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer) AndAlso winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Low-E/Argon Glass - generate - Pricemods - PB4 - R60104 [condition type: direct]
            Dim dLookupValue As Single
            ' Price book dimensions are looked up by the containing unit's width, passed as a
            ' Single.
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60104 As Single = 0 'NO_NULLS
            PM_60104 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60104
            Dim PM_60213 As Single
            PM_60213 = PM_60104 'NO_NULLS
            winPMC.SetPriceModValue("Low E Argon Glass", PM_60213)
            Me.AddPricingHistory("Low E Argon Glass", PM_60213, iUnit, , , , "=", 60104, cTempSum, False)
        End If
        ' This is an exact match on "Low-E/Argon", unlike the substring test above, so tinted
        ' Low-E glass does not get the triple charge.
        If (winProps.QV5_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") _
                    AndAlso Me.IsVisible(winProps.Q5_Glass_GlazingMethod) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Low-E/Argon") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Add charge on base price - generate - Pricemods - PB4 - R38509 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_38509 As Single = 0 'NO_NULLS
            PM_38509 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_38509
            ' This adds to the existing value rather than replacing it. A lookup of 40 on an
            ' existing Triple Thermo of 15 stores 55. The history gets "+" with cTempSum 40, this
            ' rule's own share.
            PM_38509 = PM_38509 + winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", PM_38509)
            Me.AddPricingHistory("Triple Thermo", PM_38509, iUnit, , , , "+", 38509, cTempSum, False)
        End If
        If (winProps.QV5_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit") _
                    AndAlso Me.IsVisible(winProps.Q5_Glass_GlazingMethod) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Low-E/Argon") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Laminated Glass - generate - Pricemods - PB4 - R38510 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_38510 As Single = 0 'NO_NULLS
            PM_38510 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_38510
            ' Same accumulation as Triple Thermo, applied to Laminated Glass.
            PM_38510 = PM_38510 + winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", PM_38510)
            Me.AddPricingHistory("Laminated Glass", PM_38510, iUnit, , , , "+", 38510, cTempSum, False)
        End If
        If (winProps.iSeriesID = 19) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Blinds - generate - Pricemods - PB4 - R38511 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_38511 As Single = 0 'NO_NULLS
            PM_38511 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds", "0", dLookupValue, 0, errCode, (Me.m_iPriceBookID))) 'NO_NULLS
            cTempSum = PM_38511
            ' Blinds replace any earlier Internal Blinds value instead of adding to it.
            winPMC.SetPriceModValue("Internal Blinds", PM_38511)
            Me.AddPricingHistory("Internal Blinds", PM_38511, iUnit, , , , "=", 38511, cTempSum, False)
        End If
        ' AndAlso binds tighter than OrElse, so the visibility check applies only to plain
        ' "Bronze". "Bronze, Low-E/Argon" is charged whether or not the glass question is visible.
        If (winProps.QV4_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") _
                    OrElse ((winProps.QV4_Glass_GlassTypeAnswer = "Bronze") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType)) Then
            'Condition - Bronze Glass for slider - generate - Pricemods - PB4 - R59366 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_59366 As Single = 0 'NO_NULLS
            PM_59366 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Gris-Bronze", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_59366
            winPMC.SetPriceModValue("Bronze Glass", PM_59366)
            Me.AddPricingHistory("Bronze Glass", PM_59366, iUnit, , , , "=", 59366, cTempSum, False)
        End If
        ' Neither grey answer has a visibility check. Grey uses the same Gris-Bronze dimension as
        ' bronze, so both tints cost the same at a given width.
        If (winProps.QV4_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") _
                    OrElse (winProps.QV4_Glass_GlassTypeAnswer = "Grey") Then
            'Condition - Grey for slider - generate - Pricemods - PB4 - R59367 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_59367 As Single = 0 'NO_NULLS
            PM_59367 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Gris-Bronze", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_59367
            winPMC.SetPriceModValue("Grey Glass", PM_59367)
            Me.AddPricingHistory("Grey Glass", PM_59367, iUnit, , , , "=", 59367, cTempSum, False)
        End If
        ' This tests the window set's series, not the window's. A visible plain "Bronze" answer
        ' has already set Bronze Glass above, so for series 4 sets this value replaces that one.
        If (wsProps.iWSSeries = 4) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Bronze") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Bronze Glass for Panel SL - generate - Pricemods - PB4 - R60568 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60568 As Single = 0 'NO_NULLS
            PM_60568 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Ren S2 Glass Bronze Grey", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60568
            winPMC.SetPriceModValue("Bronze Glass", PM_60568)
            Me.AddPricingHistory("Bronze Glass", PM_60568, iUnit, , , , "=", 60568, cTempSum, False)
        End If
	End Sub
	
	''' <summary>
	''' Hinged glass options are split by series: 2, 19 and 6 go to R60137, and 4 and 5 go to
	''' R60138. Any other series gets no glass charge here.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB4_R60103(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        If (winProps.iSeriesID = 2) _
                    OrElse (winProps.iSeriesID = 19) _
                    OrElse (winProps.iSeriesID = 6) Then
            'Condition - Slider Bay/Bow Non Direct - generate - Pricemods - PB4 - R60137 [condition type: direct]
            GeneratePriceMods_PB4_R60137(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iSeriesID = 4) _
                    OrElse (winProps.iSeriesID = 5) Then
            'Condition - Slider Bay/Bow Non Direct - generate - Pricemods - PB4 - R60138 [condition type: direct]
            GeneratePriceMods_PB4_R60138(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
	End Sub
	
	''' <summary>
	''' Panel SL wide sash glass for hinged units. Low E Argon Glass is only ever set to 0 here,
	''' because this rule has no Low-E lookup.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB4_R60137(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim cTempSum As Single
        Dim lngPriceDimID As Long
        Dim errCode As PricingReturnCodes
        Dim sTemp As String
        Dim iTemp As Integer
        Dim sSelectionID As String
        Dim bIsPropVisible As Boolean
		If True Then
            'Condition - Global Dim Price - generate - Pricemods - PB4 - R38508 [condition type: direct]
            Dim PM_38508 As Single = 0 'NO_NULLS
            cTempSum = PM_38508
            Dim PM_60111 As Single
            PM_60111 = PM_38508 'NO_NULLS
            winPMC.SetPriceModValue("Low E Argon Glass", PM_60111)
            Me.AddPricingHistory("Low E Argon Glass", PM_60111, iUnit, , , , "=", 38508, cTempSum, False)
        End If
        If (winProps.QV5_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") _
                    AndAlso Me.IsVisible(winProps.Q5_Glass_GlazingMethod) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Low-E/Argon") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Add charge on base price - generate - Pricemods - PB4 - R60109 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60109 As Single = 0 'NO_NULLS
            PM_60109 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Triple", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60109
            PM_60109 = PM_60109 + winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", PM_60109)
            Me.AddPricingHistory("Triple Thermo", PM_60109, iUnit, , , , "+", 60109, cTempSum, False)
        End If
        If (winProps.QV5_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit") _
                    AndAlso Me.IsVisible(winProps.Q5_Glass_GlazingMethod) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Low-E/Argon") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Laminated Glass - generate - Pricemods - PB4 - R60108 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60108 As Single = 0 'NO_NULLS
            PM_60108 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Laminated", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60108
            PM_60108 = PM_60108 + winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", PM_60108)
            Me.AddPricingHistory("Laminated Glass", PM_60108, iUnit, , , , "+", 60108, cTempSum, False)
        End If
        If (winProps.iSeriesID = 19) _
                    AndAlso (winProps.QV4_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - For SL Blind select - generate - Pricemods - PB4 - R60107 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60107 As Single = 0 'NO_NULLS
            PM_60107 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Blinds", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60107
            winPMC.SetPriceModValue("Internal Blinds", PM_60107)
            Me.AddPricingHistory("Internal Blinds", PM_60107, iUnit, , , , "=", 60107, cTempSum, False)
        End If
        ' Unlike the non-hinged rule, plain "Bronze" and "Grey" answers get no tint charge here,
        ' and there is no visibility check.
        If (winProps.QV4_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
            'Condition - Bronze Glass for slider narrow - generate - Pricemods - PB4 - R60106 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60106 As Single = 0 'NO_NULLS
            PM_60106 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Bronze or Grey", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60106
            winPMC.SetPriceModValue("Bronze Glass", PM_60106)
            Me.AddPricingHistory("Bronze Glass", PM_60106, iUnit, , , , "=", 60106, cTempSum, False)
        End If
        If (winProps.QV4_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
            'Condition - Grey for slider narrow - generate - Pricemods - PB4 - R60105 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60105 As Single = 0 'NO_NULLS
            PM_60105 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Bronze or Grey", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60105
            winPMC.SetPriceModValue("Grey Glass", PM_60105)
            Me.AddPricingHistory("Grey Glass", PM_60105, iUnit, , , , "=", 60105, cTempSum, False)
        End If
	End Sub
	
	''' <summary>
	''' Unlike R60137, this does not reset Low E Argon Glass to 0 first, so when the answer is not
	''' "Low-E/Argon" the value is left as it was.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB4_R60138(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim cTempSum As Single
        Dim lngPriceDimID As Long
        Dim errCode As PricingReturnCodes
        Dim sTemp As String
        Dim iTemp As Integer
        Dim sSelectionID As String
        Dim bIsPropVisible As Boolean
        ' Exact match on "Low-E/Argon": tinted Low-E answers get only their tint charge in this
        ' rule, not the Low-E charge.
        If (winProps.QV4_Glass_GlassTypeAnswer = "Low-E/Argon") _
                    AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
            'Condition - Low-E/Argon Glass - generate - Pricemods - PB4 - R60136 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60136 As Single = 0 'NO_NULLS
            PM_60136 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60136
            Dim PM_60113 As Single
            PM_60113 = PM_60136 'NO_NULLS
            winPMC.SetPriceModValue("Low E Argon Glass", PM_60113)
            Me.AddPricingHistory("Low E Argon Glass", PM_60113, iUnit, , , , "=", 60136, cTempSum, False)
        End If
        If (winProps.QV4_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
            'Condition - Bronze Glass for slider narrow - generate - Pricemods - PB4 - R60132 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60132 As Single = 0 'NO_NULLS
            PM_60132 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Ren S2 Glass Bronze Grey", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60132
            winPMC.SetPriceModValue("Bronze Glass", PM_60132)
            Me.AddPricingHistory("Bronze Glass", PM_60132, iUnit, , , , "=", 60132, cTempSum, False)
        End If
        If (winProps.QV4_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
            'Condition - Grey for slider narrow - generate - Pricemods - PB4 - R60131 [condition type: direct]
            Dim dLookupValue As Single
            dLookupValue = winPMC.ContainingUnit.Width
            Dim PM_60131 As Single = 0 'NO_NULLS
            PM_60131 = ((CType(Me, VSAPKLibrary)).DataAccess.LookupPricingDim("Panel SL Ren S2 Glass Bronze Grey", "0", dLookupValue, 0, errCode, Me.m_iPriceBookID)) 'NO_NULLS
            cTempSum = PM_60131
            winPMC.SetPriceModValue("Grey Glass", PM_60131)
            Me.AddPricingHistory("Grey Glass", PM_60131, iUnit, , , , "=", 60131, cTempSum, False)
        End If
	End Sub
	
End Class
