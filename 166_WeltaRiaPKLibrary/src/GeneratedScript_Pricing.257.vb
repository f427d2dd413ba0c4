Imports System.Math

Imports WeltaRia.VSAPKLib
Imports WeltaRia.VSAPKLib.HelperObjs
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated from Pricing Script"

    ''' <summary>
    ''' Sill finish rules for the slider. Each rule feeds the unit width to a price lookup,
    ''' stores the result under 'Sill Finish' and logs it with its rule number.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77176(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        ' This rule and the next compare the finish answer to different text, so at most one
        ' of them sets 'Sill Finish'. The answer has to match exactly, including the
        ' "Annodized" spelling used for the clear finish.
        If winProps.QV25_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" Then
            'Slider PVC Sill Clear Anodized' Price Book #9, Rule 77961
            'Set 'Sill Finish' PriceModValue to LookupPricingDim("Slider PVC Sill Clear Anodized", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            ' The status starts at 0 for each lookup.
            argstatus = CType(0, PricingReturnCodes)
            ' The unit width is the dimension passed to the lookup, with "0" and 0 as the
            ' other arguments. For example, a unit 72 wide looks up 'Slider PVC Sill Clear
            ' Anodized' at width 72 in the price book held in m_iPriceBookID.
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            ' fBasePrice held the width only as the lookup input. It is overwritten with the
            ' looked-up price so the history logs the price, not the width. With the "="
            ' operator both logged values are the same.
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77961, fBasePrice, False)
        End If

        If winProps.QV25_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" Then
            'Slider PVC Sill Champagne Anodized' Price Book #9, Rule 77962
            'Set 'Sill Finish' PriceModValue to LookupPricingDim("Slider PVC Sill Champagne Anodized", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Sill Champagne Anodized", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77962, fBasePrice, False)
        End If

        ' Unlike the two rules above, this one does not test the sill type, so it subtracts
        ' from whatever 'Sill Finish' holds at this point. It applies only while the sill
        ' finish question is visible, so an answer left on a hidden question is ignored.
        If winProps.iSeriesID = 19 AndAlso winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(winProps.Q26_Frame_SillFinish) Then
            'Slider BVEP Champagne Anodized Sill ' Price Book #9, Rule 77963
            'Set 'Sill Finish' PriceModValue to 'Sill Finish' PriceModValue - LookupPricingDim("Slider BVEP Champagne Anodized Sill ", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            ' The trailing space inside the lookup name is part of the name passed to the
            ' lookup.
            fPriceModValue = DataAccess.LookupPricingDim("Slider BVEP Champagne Anodized Sill ", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            ' Subtracts this lookup from the current 'Sill Finish' value instead of replacing
            ' it, so it has to run after rules 77961 and 77962. For example, if 77962 set 40
            ' and this lookup returns 15, 'Sill Finish' becomes 25. The history then logs 25
            ' as the modified price and 15 as the base price, with the "-" operator.
            fPriceModValue = winPMC.GetPriceModValue("Sill Finish") - fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "-", 77963, fBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Picks the sill finish lookups by window series. A series outside 2, 4, 5, 6 and 19 gets
    ''' no 'Sill Finish' value from this method.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77177(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Series 4 and 5 take the Ren S2 sill finish lookups, and series 19, 2 and 6 take the
        ' wide sash ones. The two sets do not overlap, so at most one child method runs per
        ' unit.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
            GeneratePriceMods_PB9_R77182(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 Then
            GeneratePriceMods_PB9_R77183(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Ren S2 sill finish, reached for series 4 and 5. The two rules test different finish
    ''' answers, so at most one sets 'Sill Finish'.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77182(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        If winProps.QV25_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" Then
            'Panel SL Ren S2 Sill Clear Ann.' Price Book #9, Rule 78146
            'Set 'Sill Finish' PriceModValue to LookupPricingDim("Panel SL Ren S2 Sill Clear Ann.", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Clear Ann.", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78146, fBasePrice, False)
        End If

        If winProps.QV25_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" Then
            'Panel SL Ren S2 Sill Champagne Ann.' Price Book #9, Rule 78147
            'Set 'Sill Finish' PriceModValue to LookupPricingDim("Panel SL Ren S2 Sill Champagne Ann.", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Champagne Ann.", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78147, fBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Wide sash sill finish, reached for series 19, 2 and 6. The two rules test different
    ''' finish answers, so at most one sets 'Sill Finish'.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77183(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        If winProps.QV25_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" Then
            'Panel SL Wide Sash Clear Anodized Sill' Price Book #9, Rule 78148
            'Set 'Sill Finish' PriceModValue to LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78148, fBasePrice, False)
        End If

        If winProps.QV25_Frame_SillTypeAnswer = "Aluminum Sill" AndAlso winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" Then
            'Panel SL Wide Sash Champagne Anodized Sill' Price Book #9, Rule 78149
            'Set 'Sill Finish' PriceModValue to LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Finish", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Finish", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78149, fBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Slider sill extension, priced only when there is no brickmould or nail fin and that
    ''' question is visible.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77178(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        ' Clear finish is priced here only for the loose extension answer. The champagne rule
        ' below accepts both the loose and the non-loose answers.
        If winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer = "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            'Slider PVC Sill Extension Clear
            'Set 'Sill Extension' PriceModValue to LookupPricingDim("Slider PVC Sill Extension Clear", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Sill Extension Clear", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77959, fBasePrice, False)
        End If

        ' AndAlso binds tighter than OrElse, so this reads as two full groups joined by
        ' OrElse. Both need champagne finish, no brickmould or nail fin, and a visible
        ' question, and they differ only in the extension answer. A clause added to one side
        ' narrows only that group.
        If winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer = "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer = "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            'Slider PVC Sill Extension Champagne
            'Set 'Sill Extension' PriceModValue to LookupPricingDim("Slider PVC Sill Extension Champagne", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Sill Extension Champagne", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77960, fBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the sill extension lookups by series. Series 4 and 5 are matched on the window
    ''' set, and 6, 19 and 2 on the window.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77179(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The first test reads the window set series, while the second reads the window's own
        ' series. If the two disagree, both child methods can run for one unit, and whichever
        ' matches later sets 'Sill Extension' last.
        If wsProps.iWSSeries = 4 OrElse wsProps.iWSSeries = 5 Then
            GeneratePriceMods_PB9_R77180(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 Then
            GeneratePriceMods_PB9_R77181(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Ren S2 sill extension, chosen by finish colour. Either extension answer prices the same
    ''' for a given finish.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77180(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        ' AndAlso binds tighter than OrElse, so this means clear finish with either the fixed
        ' or the loose extension answer. Unlike the slider extension rules, there is no
        ' brickmould or visibility test here.
        If winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            'Panel SL Ren S2 Sill Ext Clear Ann.' Price Book #9, Rule 78150
            'Set 'Sill Extension' PriceModValue to LookupPricingDim("Panel SL Ren S2 Sill Ext Clear Ann.", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Ext Clear Ann.", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78150, fBasePrice, False)
        End If

        If winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            'Panel SL Ren S2 Sill Ext Champagne Ann.' Price Book #9, Rule 78151
            'Set 'Sill Extension' PriceModValue to LookupPricingDim("Panel SL Ren S2 Sill Ext Champagne Ann.", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Ext Champagne Ann.", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78151, fBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Wide sash sill extension by finish, followed by a rule that sets the extension to zero
    ''' for a brickmould answer.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77181(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        If winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            'Panel SL Wide Sash Clear Anodized Sill' Price Book #9, Rule 78152
            'Set 'Sill Extension' PriceModValue to LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78152, fBasePrice, False)
        End If

        If winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            'Panel SL Wide Sash Champagne Anodized Sill Ext' Price Book #9, Rule 78153
            'Set 'Sill Extension' PriceModValue to LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill Ext", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill Ext", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78153, fBasePrice, False)
        End If

        ' This rule runs after the two extension rules in this method. When it matches, its
        ' zero is the last 'Sill Extension' value set here, and the history logs 0 as both the
        ' modified and the base price.
        If LCase(winProps.QV27_Frame_BrickmouldorNailFinAnswer) Like "*brickmould*" Then
            'Slider PVC Brickmould REG' Price Book #9, Rule 78154
            'Set 'Sill Extension' PriceModValue to 0
            fPriceModValue = 0
            ' With no lookup, the logged base price is also 0.
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Sill Extension", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Sill Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78154, fBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Brickmould and nail fin prices by the brickmould or nail fin answer. Each brickmould
    ''' option group maps to one width-based lookup.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77211(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPriceModValue As Single
        Dim fBasePrice As Single
        Dim argstatus As PricingReturnCodes


        ' Each brickmould rule below tests the same answer against different text, so at most
        ' one of them sets 'Brickmould'. A doubled quote inside a string is one inch mark in
        ' the compared text.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" Then
            'Slider PVC Brickmould REG' Price Book #9, Rule 77964
            'Set 'Brickmould' PriceModValue to LookupPricingDim("Slider PVC Brickmould REG", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Brickmould REG", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Brickmould", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Brickmould", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77964, fBasePrice, False)
        End If

        ' Nail fin and J-trim brickmould share one lookup, so both answers price the same for
        ' a given width.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            'Slider PVC Brickmould NF or J' Price Book #9, Rule 77965
            'Set 'Brickmould' PriceModValue to LookupPricingDim("Slider PVC Brickmould NF or J", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Brickmould NF or J", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Brickmould", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Brickmould", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77965, fBasePrice, False)
        End If

        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" Then
            'Slider PVC Brickmould WOOD CAPPED' Price Book #9, Rule 77966
            'Set 'Brickmould' PriceModValue to LookupPricingDim("Slider PVC Brickmould WOOD CAPPED", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Brickmould WOOD CAPPED", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Brickmould", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Brickmould", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77966, fBasePrice, False)
        End If

        ' Both 2 inch capped wood answers share one lookup, separate from the 1 1/4 and 1 1/2
        ' capped wood lookup above.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "Contour PVC Capped Wood Brickmould 2""" Then
            'Slider PVC Brickmould WOOD CAPPED 2 inches' Price Book #9, Rule 77967
            'Set 'Brickmould' PriceModValue to LookupPricingDim("Slider PVC Brickmould WOOD CAPPED 2 inches", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Brickmould WOOD CAPPED 2 inches", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Brickmould", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Brickmould", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77967, fBasePrice, False)
        End If

        ' Nail fin only is priced under its own 'Nail Fin' key rather than 'Brickmould'. It
        ' applies only while the brickmould or nail fin question is visible.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) Then
            'Slider PVC Brickmould Nail Fin' Price Book #9, Rule 77968
            'Set 'Nail Fin' PriceModValue to LookupPricingDim("Slider PVC Brickmould Nail Fin", "0", Width, 0)
            fBasePrice = winPMC.ContainingUnit.Width
            argstatus = CType(0, PricingReturnCodes)
            fPriceModValue = DataAccess.LookupPricingDim("Slider PVC Brickmould Nail Fin", "0", fBasePrice, 0, argstatus, m_iPriceBookID)
            fBasePrice = fPriceModValue
            winPMC.SetPriceModValue("Nail Fin", fPriceModValue)

            'Add Pricing History. Due to a modifier being used, the BasePrice and ModifiedPrice may vary.
            AddPricingHistory("Nail Fin", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77968, fBasePrice, False)
        End If

    End Sub

#End Region

End Class
