Imports WeltaRia
Imports WeltaRia.PK35
Imports WeltaRia.PK35.PKLibrary
Imports WeltaRia.Common

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Script Generated Code: Add Price Mods/Labor Mods "
    ' This section added by Add Price mod/labor code tool
    ''' <summary>
    ''' Generated function for adding price mod(s) and labor mods,
    ''' VSA Price Book 8, Requirement #: 74822.
    ''' </summary>
    ''' <param name="winPMC">Price mod container associated with window</param>
    ''' <param name="iUnit">0 if window level, 1 if frame level, else index of sub unit type (not defined here)</param>
    ''' <remarks>This function is generated code</remarks>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74822(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, _
                                    ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This function added by Add Price mod/labor code tool
        Dim fPrice As Single
        ' dValue is a Single, so scaled prices such as dValue * 3.8 are held at single
        ' precision.
        Dim dValue As Single
        ' These search arguments are shared across blocks. Every block that reads them sets
        ' them first, so values never carry over between rules.
        Dim sSearchArg1 As String = ""
        Dim sSearchArg2 As String = ""
        Dim sPriceMod As String = ""

        ' AndAlso binds tighter than OrElse, so each answer is paired with its own visibility
        ' check. Either panel alone is enough to trigger the upcharge.
        If (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior") AndAlso _
                IsVisible(winProps.Q123_DoorPanel_GlassMoulding) OrElse _
            (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / PVC Exterior") AndAlso _
                IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) Then
            ' Get value using new Custom keyword
            ' Added covered Custom function (added constant for Price Book ID)
            dValue = CustomValue("GetPVCGlassMouldingPrice_PromoPLus2015", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            ' This price changed by price matrix 15022
            dValue = dValue * 3.8 ' In place change for multiple

            ' Save off markup value before overwritten by rounding
            fPrice = dValue
            ' fPrice keeps the scaled but unrounded amount for the history. For example, a
            ' custom value of 12.34 becomes 46.892 before rounding.
            dValue = Round(dValue, 1, RoundingDirections.Nearest)

            ' Set calculated value in price mod container
            winPMC.SetPriceModValue("Contour Glass Moulding", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            AddPricingHistory("Contour Glass Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 74821, fPrice, False)
        End If

        ' Same shape as the PVC/PVC rule, but with its own custom function and its own price
        ' mod name, so the two never overwrite each other.
        If ((winProps.QV123_DoorPanel_GlassMouldingAnswer = "Contemporary PVC") AndAlso _
                IsVisible(winProps.Q123_DoorPanel_GlassMoulding)) OrElse _
            (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Contemporary PVC") AndAlso _
                IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) Then
            ' Get value using new Custom keyword
            ' Added covered Custom function (added constant for Price Book ID)
            dValue = CustomValue("GetPVCGlassMouldingUpcharge_Contemporain", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            ' This price changed by price matrix 15038
            dValue = dValue * 3.8 ' In place change for multiple

            ' Save off markup value before overwritten by rounding
            fPrice = dValue
            ' fPrice keeps the 3.8x amount before rounding, so the history can show both
            ' values.
            dValue = Round(dValue, 1, RoundingDirections.Nearest)

            ' Set calculated value in price mod container
            winPMC.SetPriceModValue("Contemporary Glass Moulding", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            AddPricingHistory("Contemporary Glass Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 76699, fPrice, False)
        End If

        ' The door panel lookup applies only when the product is not an entrance door. The
        ' sidelite rule below requires an entrance door, so only one of the two can write
        ' "Contemporary Aluminum Moulding".
        If (winProps.iPType <> ProductTypes.PT_ENTRANCE_DOOR) AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "Contemporary Aluminum Ext/PVC Int") AndAlso _
         IsVisible(winProps.Q123_DoorPanel_GlassMoulding) Then
            sSearchArg1 = winProps.QV118_DoorPanel_GlassSizeAnswer    ' Glass Size 
            sSearchArg2 = winProps.QV123_DoorPanel_GlassMouldingAnswer    ' Glass Moulding
            sPriceMod = "Contemporary Aluminum - Door Panel"   ' Price Function

            ' The lookup is keyed by glass size and moulding answer, so both must be set
            ' before this call. The value is not rounded, so fPrice and dValue are equal.
            dValue = DataAccess.LookupPricingAttr(sPriceMod, "0", sSearchArg1, sSearchArg2, m_iPriceBookID)

            ' Save off markup value before overwritten by rounding   
            fPrice = dValue

            ' Set calculated value in price mod container. 
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", dValue)

            'This history created by Add price mod/labor code tool
            AddPricingHistory("Contemporary Aluminum Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 87027, fPrice, False)
        End If

        ' Entrance doors price this moulding from the sidelite answers instead. The looked-up
        ' value is stored as is, with no multiplier or rounding.
        If (winProps.iPType = ProductTypes.PT_ENTRANCE_DOOR) AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Contemporary Aluminum Ext/PVC Int") AndAlso _
         IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) Then
            sSearchArg1 = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer  ' Glass Size 
            sSearchArg2 = winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer    ' Glass Moulding
            sPriceMod = "Contemporary Aluminum Sidelite Panel"   ' Price Function

            dValue = DataAccess.LookupPricingAttr(sPriceMod, "0", sSearchArg1, sSearchArg2, m_iPriceBookID)

            ' Save off markup value before overwritten by rounding   
            fPrice = dValue

            ' Set calculated value in price mod container. 
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", dValue)

            'This history created by Add price mod/labor code tool
            AddPricingHistory("Contemporary Aluminum Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 87028, fPrice, False)
        End If

        ' AndAlso binds tighter than OrElse, so this is (door family outside the five listed
        ' AND door moulding PVC/PVC AND visible) OR (sidelite family outside the four listed
        ' AND sidelite moulding PVC/PVC AND visible). The door side checks no visibility for
        ' Q108. This block must stay after the first Contour block, so its zero replaces the
        ' 3.8x price set there.
        If (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer <> "Bore No Glass") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior") AndAlso IsVisible(winProps.Q123_DoorPanel_GlassMoulding) OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line") AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer <> "Bore No Glass") AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / PVC Exterior" AndAlso IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) Then
            ' The mod is stored as zero, with a history entry, rather than left unset.
            dValue = 0
            ' Save off markup value before overwritten by rounding
            fPrice = dValue
            ' Set calculated value in price mod container
            winPMC.SetPriceModValue("Contour Glass Moulding", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            AddPricingHistory("Contour Glass Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 74830, fPrice, False)
        End If

        ' Aluminum exterior moulding on either panel gets the same 3.8x scaling and rounding
        ' as the PVC rules.
        If (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso _
                IsVisible(winProps.Q123_DoorPanel_GlassMoulding) OrElse _
            (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso _
                IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) Then
            ' Get value using new Custom keyword
            ' Added covered Custom function (added constant for Price Book ID)
            dValue = CustomValue("GetAluminumGlassMouldingPrice_H2015", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            ' This price changed by price matrix 14860
            dValue = dValue * 3.8 ' In place change for multiple

            ' Save off markup value before overwritten by rounding
            fPrice = dValue
            ' The history gets the unrounded fPrice, while the container stores the rounded
            ' dValue.
            dValue = Round(dValue, 1, RoundingDirections.Nearest)

            ' Set calculated value in price mod container
            winPMC.SetPriceModValue("Aluminum Glass Moulding", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            AddPricingHistory("Aluminum Glass Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 74823, fPrice, False)
        End If

        ' Each OrElse branch repeats the non-entrance-door test, because AndAlso groups each
        ' test with its own moulding answer. Any of the four Mastergrain answers qualifies.
        If (winProps.iPType <> ProductTypes.PT_ENTRANCE_DOOR) AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured C/M") AndAlso _
         IsVisible(winProps.Q123_DoorPanel_GlassMoulding) OrElse winProps.iPType <> ProductTypes.PT_ENTRANCE_DOOR AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Oak") AndAlso _
         IsVisible(winProps.Q123_DoorPanel_GlassMoulding) OrElse winProps.iPType <> ProductTypes.PT_ENTRANCE_DOOR AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Adler") AndAlso _
         IsVisible(winProps.Q123_DoorPanel_GlassMoulding) OrElse winProps.iPType <> ProductTypes.PT_ENTRANCE_DOOR AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Fir") AndAlso _
         IsVisible(winProps.Q123_DoorPanel_GlassMoulding) Then
            ' Door panel glass size and moulding answer are the lookup keys for the
            ' Mastergrain door upcharge.
            sSearchArg1 = winProps.QV118_DoorPanel_GlassSizeAnswer    ' Glass Size
            sSearchArg2 = winProps.QV123_DoorPanel_GlassMouldingAnswer    ' Glass Moulding
            sPriceMod = "Mastergrain Glass Moulding upcharge Door"   ' Price Function
            dValue = DataAccess.LookupPricingAttr(sPriceMod, "0", sSearchArg1, sSearchArg2, m_iPriceBookID)

            ' Save off markup value before overwritten by rounding   
            fPrice = dValue

            ' This adds to whatever "Glass Moulding" already holds rather than replacing it,
            ' and the history uses "+". fPrice keeps only this lookup amount while dValue is
            ' the running total. For example, a lookup of 40 on an existing 25 stores 65 and
            ' logs 40.
            dValue = dValue + winPMC.GetPriceModValue("Glass Moulding")
            ' Set calculated value in price mod container. 
            winPMC.SetPriceModValue("Glass Moulding", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            'This history created by Add price mod/labor code tool
            AddPricingHistory("Glass Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "+", 76980, fPrice, False)
        End If

        ' Mirror of the door Mastergrain rule, but only for entrance doors and using the
        ' sidelite size and moulding answers.
        If (winProps.iPType = ProductTypes.PT_ENTRANCE_DOOR) AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured C/M") AndAlso _
         IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType = ProductTypes.PT_ENTRANCE_DOOR AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Oak") AndAlso _
         IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType = ProductTypes.PT_ENTRANCE_DOOR AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Adler") AndAlso _
         IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType = ProductTypes.PT_ENTRANCE_DOOR AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Fir") AndAlso _
         IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding) Then
            ' The sidelite answers replace the door answers as lookup keys for entrance doors.
            sSearchArg1 = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer    ' Glass Size
            sSearchArg2 = winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer    ' Glass Moulding
            sPriceMod = "Mastergrain Glassmoulding Upcharge Sidelite"   ' Price Function
            dValue = DataAccess.LookupPricingAttr(sPriceMod, "0", sSearchArg1, sSearchArg2, m_iPriceBookID)

            ' Save off markup value before overwritten by rounding   
            fPrice = dValue

            ' Same accumulation as the door rule. Because the two rules split on iPType, at
            ' most one of them adds in a single call.
            dValue = dValue + winPMC.GetPriceModValue("Glass Moulding")
            ' Set calculated value in price mod container. 
            winPMC.SetPriceModValue("Glass Moulding", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            'This history created by Add price mod/labor code tool
            AddPricingHistory("Glass Moulding", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "+", 76981, fPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Generated function for adding price mod(s) and labor mods,
    ''' VSA Price Book 8, Requirement #: 71023.
    ''' </summary>
    ''' <param name="winPMC">Price mod container associated with window</param>
    ''' <param name="iUnit">0 if window level, 1 if frame level, else index of sub unit type (not defined here)</param>
    ''' <remarks>This function is generated code</remarks>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R71023(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, _
                                    ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This function added by Add Price mod/labor code tool
        Dim fPrice As Single
        ' dValue is a Single. The flat amounts below are whole numbers, so no rounding step is
        ' applied.
        Dim dValue As Single

        ' Added sidelight
        If (winProps.QV118_DoorPanel_GlassSizeAnswer <> "Custom") OrElse (winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer <> "Custom") Then
            ' Get the price for the attribute selected
            dValue = 0
            ' This condition fails only when both the door and sidelite glass sizes are
            ' "Custom", so most configurations first get the flat 114 here.
            dValue = dValue + 114
            ' Save off markup value before overwritten by rounding
            fPrice = dValue
            ' Set calculated value in price mod container
            winPMC.SetPriceModValue ("Cut Out No Glass", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            AddPricingHistory("Cut Out No Glass", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 71481, fPrice, False)
        End If

        ' Added sidelight
        If (winProps.QV118_DoorPanel_GlassSizeAnswer = "Custom") OrElse (winProps.QV125_DoorPanel_CustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location") OrElse (winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer = "Custom") AndAlso IsVisible(winProps.Q122_SidelitePanel_SideliteGlassSize) OrElse (winProps.QV126_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location") AndAlso IsVisible(winProps.Q126_SidelitePanel_SideliteCustomGlassCutOutLocation) Then
            ' Get the price for the attribute selected
            dValue = 0
            ' This block runs after the 114 block and writes the same "Cut Out No Glass" mod,
            ' so 543 wins whenever any custom size or custom cut-out location applies. For
            ' example, a custom door size with a standard sidelite gets 114 and then 543, and
            ' both are logged in history.
            dValue = dValue + 543
            ' Save off markup value before overwritten by rounding
            fPrice = dValue
            ' Set calculated value in price mod container
            winPMC.SetPriceModValue ("Cut Out No Glass", dValue)
            ' Need to pass the unrounded fPrice value for history
            ' Name the attribute
            AddPricingHistory("Cut Out No Glass", dValue, iUnit, -1, SubUnitTypes.UNDEFINED, -1, "=", 71482, fPrice, False)
        End If

        ' Added sidelight
        If (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
            ' A cut-out family on either panel, if visible, hands pricing to the R71017 rule
            ' with the same arguments.
            Call GeneratePriceMods_PB8_R71017(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This condition checks no visibility. It can hold together with the one above, in
        ' which case R71017 runs first and then R71018.
        If (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") Then
            Call GeneratePriceMods_PB8_R71018(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

End Class
