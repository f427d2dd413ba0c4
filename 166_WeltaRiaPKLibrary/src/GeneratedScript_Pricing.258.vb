' Prices the brickmould and anodized sill-extension options of a unit. A dispatcher sends the unit
' to one of two pricing routines based on its series ID. Each routine looks up a price for the
' chosen brickmould, keyed by the unit's width in the current price book, and stores it under the
' "Brickmould" price mod. A matching sill-extension answer then adds its own looked-up price to
' that stored value, so the replacing steps have to run before the adding ones. A separate
' dispatcher forwards every unit except transoms to another routine.
Option Strict Off
Option Explicit On
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing
    ''' <summary>
    ''' Dispatcher by series. Series 5 or 4 use the R77184 tables and series 2, 19 or 6 use the
    ''' R77185 tables. The two sets of IDs do not overlap, so at most one routine runs, and any
    ''' other series gets no brickmould price from this method.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77212(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
    '78155 : Panel SL Ren S2 Brickmould ~ PVC Brickmould, Ext Sill 1 1/4" ( DERIVED )
    '78156 : Panel SL Ren S2 Brickmould ~ PVC Brickmould w/Nail Fin, Ext Sill 1 1/4" ( DERIVED )
    '78157 : Panel SL Ren S2 Brickmould ~ PVC Capped Wood Brickmould, Ext Sill 1 1/4" ( DERIVED )
    '78158 : Panel SL Ren S2 Brickmould ~ Clear Annodized Sill Extension ( BASE )
    '78159 : Panel SL Ren S2 Brickmould ~ Champagne Annodized Sill Extension ( BASE )

        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
            GeneratePriceMods_PB9_R77184(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 Then
            GeneratePriceMods_PB9_R77185(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Applies the Ren S2 tables for rules 78155 to 78159. The three brickmould branches compare
    ''' one answer against different strings, so at most one of them sets the value. The two sill
    ''' branches require different finishes, so at most one of them adds to it.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77184(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
    '78155 : Panel SL Ren S2 Brickmould ~ PVC Brickmould, Ext Sill 1 1/4" ( DERIVED )
    '78156 : Panel SL Ren S2 Brickmould ~ PVC Brickmould w/Nail Fin, Ext Sill 1 1/4" ( DERIVED )
    '78157 : Panel SL Ren S2 Brickmould ~ PVC Capped Wood Brickmould, Ext Sill 1 1/4" ( DERIVED )
    '78158 : Panel SL Ren S2 Brickmould ~ Clear Annodized Sill Extension ( BASE )
    '78159 : Panel SL Ren S2 Brickmould ~ Champagne Annodized Sill Extension ( BASE )

        Dim dPrice1 As Single
        ' dPrice is reused in each branch: it first holds the width as the lookup key, then the
        ' price that comes back.
        Dim dPrice As Single
        ' The return code is reset to 0 before each lookup and passed along with it. This method
        ' does not read it after the call.
        Dim pricingReturnCode As WeltaRia.Data.PricingReturnCodes
        ' The doubled quote inside the literal is an escaped quote character in VB, which stands
        ' for the inch mark. The match is against the exact answer text.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            ' Looks up the named table by width in the price book given by m_iPriceBookID. The
            ' result replaces the width held in dPrice.
            dPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 PVC Brickmould Reg", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            ' dPrice1 keeps the looked-up amount on its own, so the history can show this
            ' component next to the resulting value.
            dPrice1 = dPrice
            ' Overwrites whatever the container already holds for "Brickmould", which fits the "="
            ' operator recorded next.
            winPMC.SetPriceModValue("Brickmould", dPrice)
            ' The history entry holds the mod name, the resulting value, the unit, the operator,
            ' the rule number and the component amount.
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "=", 78155, dPrice1, False)
        End If


        ' The nail-fin and J-Trim answers are priced from the same table and share rule 78156.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 PVC Brickmould J or NF", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "=", 78156, dPrice1, False)
        End If


        ' Capped wood brickmould with either sill size shares one table and rule 78157.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Wood Capped BM", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "=", 78157, dPrice1, False)
        End If


        ' AndAlso binds tighter than OrElse, so this reads as (Clear finish and fixed extension)
        ' or (Clear finish and loose extension). The finish string must match the answer exactly
        ' as spelled.
        If winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Ext Clear Ann.", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            ' Adds to the brickmould value already stored rather than replacing it. For example,
            ' if a brickmould branch stored 40 and this lookup returns 15, the mod becomes 55, and
            ' the history records "+" with 15 as the component.
            dPrice = dPrice + winPMC.GetPriceModValue("Brickmould")
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "+", 78158, dPrice1, False)
        End If


        ' The Champagne branch has the same shape as the Clear one. Because the finish answer
        ' cannot equal both strings, only one extension price is added.
        If winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Ext Champagne Ann.", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            dPrice = dPrice + winPMC.GetPriceModValue("Brickmould")
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "+", 78159, dPrice1, False)
        End If

    End Sub
    ''' <summary>
    ''' Mirrors R77184 but uses the Wide Sash tables and rules 78160 to 78164, in the same order:
    ''' the brickmould value is replaced first, then the sill extension adds to it.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77185(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
    '78160 : Panel SL Wide Sash Brickmould ~ PVC Brickmould, Ext Sill 1 1/4" ( DERIVED )
    '78161 : Panel SL Wide Sash Brickmould ~ PVC Brickmould w/Nail Fin, Ext Sill 1 1/4" ( DERIVED )
    '78162 : Panel SL Wide Sash Brickmould ~ PVC Capped Wood Brickmould, Ext Sill 1 1/4" ( DERIVED )
    '78163 : Panel SL Wide Sash Brickmould ~ Clear Anodized Sill Extension ( BASE )
    '78164 : Panel SL Wide Sash Brickmould ~ Champagne Anodized Sill Extension ( BASE )

        Dim dPrice1 As Single
        Dim dPrice As Single
        Dim pricingReturnCode As WeltaRia.Data.PricingReturnCodes
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash PVC Brickmould Reg", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "=", 78160, dPrice1, False)
        End If


        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash PVC Brickmould J or NF", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "=", 78161, dPrice1, False)
        End If


        ' The capped wood answers use a Wide Sash table named differently from its Ren S2
        ' counterpart. The table name has to match the lookup data exactly.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash PVC Capped Brickmould", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "=", 78162, dPrice1, False)
        End If


        ' Same grouping as the Ren S2 clear branch: the clear finish combined with either the
        ' fixed or the loose extension answer.
        If winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill Ext", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            ' Adds the stored brickmould value to this lookup, so running this branch before a
            ' brickmould branch would lose the addition when that branch overwrites the mod.
            dPrice = dPrice + winPMC.GetPriceModValue("Brickmould")
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "+", 78163, dPrice1, False)
        End If


        ' Champagne finish with either extension answer adds its table price to the stored
        ' brickmould value.
        If winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV26_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            dPrice = winPMC.ContainingUnit.Width
            pricingReturnCode = 0
            dPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill Ext", "0", dPrice, 0, pricingReturnCode, m_iPriceBookID)
            dPrice1 = dPrice
            dPrice = dPrice + winPMC.GetPriceModValue("Brickmould")
            winPMC.SetPriceModValue("Brickmould", dPrice)
            AddPricingHistory("Brickmould", dPrice, iUnit, -1, -1, -1, "+", 78164, dPrice1, False)
        End If

    End Sub
    ''' <summary>
    ''' Sends every product type except Transom to R77213, so transom units receive none of the
    ''' prices that routine sets.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77059(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If Not (winProps.iPType = WeltaRia.ProductTypes.Transom) Then
            GeneratePriceMods_PB9_R77213(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
