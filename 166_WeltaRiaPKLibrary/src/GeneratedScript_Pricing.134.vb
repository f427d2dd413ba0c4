Imports System
Imports System.Data
Imports System.StringComparer
Imports ZALDETIA.Shared
Imports ZALDETIA.Shared.Utilities
Imports WeltaRia
Imports ZALDETIA.ProductLibrary3

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    '<TABLE Generation>
    '*** START table #51820: ''Find ELEVATION California Sliders Primeline'' on the CA PriceBook
    ' Lookup Table Rule(s): 1
    ' Channel Match Lookup(s): 0

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63131(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'QV12 Brickmould or Nail Fin:PVC Brickmould, Ext Sill 1 1/4": Brickmould  = =LookupPricingTable( ‘Panel SL Ren S2 PVC Brickmould Reg’, 0, FormatDimension(Width), 0, )

        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" Then
            ' At most one of the three brickmould blocks can run, since each tests the same answer
            ' against different strings. Each of them replaces the Brickmould value rather than
            ' adding to it.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            ' The variable holds the unit width until this call and the looked-up price after it,
            ' so nothing below this line can still read the width.
            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 PVC Brickmould Reg", "0", dblTempPrice, 0, 0, m_iPriceBookID)

            ' In an "=" block the table price and the stored total are the same number, so history
            ' gets it twice.
            dblPrice = dblTempPrice
            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "=", 63797, dblPrice, False)
        End If

        'QV12 Brickmould or Nail Fin:PVC Brickmould w/Nail Fin, Ext Sill 1 1/4": Brickmould  == LookupPricingTable( ‘Panel SL Ren S2 PVC Brickmould J or NF’, 0, FormatDimension(Width), 0, )
        'QV12 Brickmould or Nail Fin:PVC Brickmould w/ J-Trim, Ext Sill 1 1/4": Brickmould  == LookupPricingTable( ‘Panel SL Ren S2 PVC Brickmould J or NF’, 0, FormatDimension(Width), 0, )

        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse _
           winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            ' Nail fin and J-trim share one price table, so either answer stores the same price
            ' for a given width.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 PVC Brickmould J or NF", "0", dblTempPrice, 0, 0, m_iPriceBookID)

            dblPrice = dblTempPrice
            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "=", 63798, dblPrice, False)
        End If

        'QV12 Brickmould or Nail Fin:PVC Capped Wood Brickmould, Ext Sill 1 1/4": Brickmould  == LookupPricingTable( ‘Panel SL Ren S2 Wood Capped BM’, 0, FormatDimension(Width), 0, )
        'QV12 Brickmould or Nail Fin:PVC Capped Wood Brickmould, 1 1/2": Brickmould  == LookupPricingTable( ‘Panel SL Ren S2 Wood Capped BM’, 0, FormatDimension(Width), 0, )

        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse _
           winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" Then
            ' Both capped wood answers, with the 1 1/4" and the 1 1/2" sill, read the same table.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Wood Capped BM", "0", dblTempPrice, 0, 0, m_iPriceBookID)

            dblPrice = dblTempPrice
            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "=", 63799, dblPrice, False)
        End If

        'QV45 Frame, Sill Finish:Clear Annodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension: Brickmould  += LookupPricingTable( ‘Panel SL Ren S2 Sill Ext Clear Ann.’, 0, FormatDimension(Width), 0, )
        'QV45 Frame, Sill Finish:Clear Annodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension - Loose: Brickmould  += LookupPricingTable( ‘Panel SL Ren S2 Sill Ext Clear Ann.’, 0, FormatDimension(Width), 0, )

        If winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse _
           winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            ' AndAlso binds tighter than OrElse, so the condition above reads as (clear finish
            ' AndAlso fixed extension) OrElse (clear finish AndAlso loose extension). Either
            ' extension needs the clear finish.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Ext Clear Ann.", "0", dblTempPrice, 0, 0, m_iPriceBookID)
            ' The table price is kept on its own before the running total is added, so the history
            ' entry shows what this step contributed.
            dblPrice = dblTempPrice
            ' This adds to whatever Brickmould holds at this point, so it must stay after the
            ' brickmould blocks. Placed before them, an "=" block would overwrite the extension
            ' price. For example, a brickmould price of 40 followed by an extension price of 15
            ' leaves 55 stored.
            dblTempPrice += winPMC.GetPriceModValue("Brickmould")

            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            ' Following the example above, history records the total 55 with "+" and this step's
            ' own 15.
            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "+", 63800, dblPrice, False)
        End If

        'QV45 Frame, Sill Finish:Champagne Anodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension: Brickmould  += LookupPricingTable( ‘Panel SL Ren S2 Sill Ext Champagne Ann.’, 0, FormatDimension(Width), 0, )
        'QV45 Frame, Sill Finish:Champagne Anodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension - Loose: Brickmould  += LookupPricingTable( ‘Panel SL Ren S2 Sill Ext Champagne Ann.’, 0, FormatDimension(Width), 0, )

        If winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse _
           winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            ' Clear and champagne compare the same finish answer, so at most one sill block adds
            ' to Brickmould for a unit.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Ext Champagne Ann.", "0", dblTempPrice, 0, 0, m_iPriceBookID)
            dblPrice = dblTempPrice
            ' As with the clear finish, this must run after the brickmould blocks or its addition
            ' is lost.
            dblTempPrice += winPMC.GetPriceModValue("Brickmould")

            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "+", 63801, dblPrice, False)
        End If
    End Sub

    '<TABLE Generation>
    '*** START table #51819: ''Find ELEVATION California Sliders Primeline Wide Sash'' on the CA PriceBook
    ' Lookup Table Rule(s): 1
    ' Channel Match Lookup(s): 0

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63132(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'QV12 Brickmould or Nail Fin:PVC Brickmould, Ext Sill 1 1/4": Brickmould  = =LookupPricingTable( ‘Panel SL Wide Sash PVC Brickmould Reg’, 0, FormatDimension(Width), 0, )

        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" Then
            ' These are the same steps as the Primeline rule, reading the Wide Sash tables. The
            ' brickmould blocks set the value and the sill blocks after them add to it.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash PVC Brickmould Reg", "0", dblTempPrice, 0, 0, m_iPriceBookID)

            dblPrice = dblTempPrice
            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "=", 63792, dblPrice, False)
        End If

        'QV12 Brickmould or Nail Fin:PVC Brickmould w/Nail Fin, Ext Sill 1 1/4": Brickmould  == LookupPricingTable( ‘Panel SL Wide Sash PVC Brickmould J or NF’, 0, FormatDimension(Width), 0, )
        'QV12 Brickmould or Nail Fin:PVC Brickmould w/ J-Trim, Ext Sill 1 1/4": Brickmould  == LookupPricingTable( ‘Panel SL Wide Sash PVC Brickmould J or NF’, 0, FormatDimension(Width), 0, )

        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse _
           winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash PVC Brickmould J or NF", "0", dblTempPrice, 0, 0, m_iPriceBookID)

            dblPrice = dblTempPrice
            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "=", 63793, dblPrice, False)
        End If

        'QV12 Brickmould or Nail Fin:PVC Capped Wood Brickmould, Ext Sill 1 1/4": Brickmould  == LookupPricingTable( ‘Panel SL Wide Sash PVC Capped Brickmould’, 0, FormatDimension(Width), 0, )
        'QV12 Brickmould or Nail Fin:PVC Capped Wood Brickmould, 1 1/2": Brickmould  == LookupPricingTable( ‘Panel SL Wide Sash PVC Capped Brickmould’, 0, FormatDimension(Width), 0, )

        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse _
           winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" Then
            ' The capped wood answers read a PVC capped table here, where the Primeline rule reads
            ' a wood capped one.
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash PVC Capped Brickmould", "0", dblTempPrice, 0, 0, m_iPriceBookID)

            dblPrice = dblTempPrice
            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "=", 63794, dblPrice, False)
        End If

        'QV45 Frame, Sill Finish:Clear Annodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension: Brickmould  += LookupPricingTable( ‘Panel SL Wide Sash Clear Anodized Sill Ext’, 0, FormatDimension(Width), 0, )
        'QV45 Frame, Sill Finish:Clear Annodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension - Loose: Brickmould  += LookupPricingTable( ‘Panel SL Wide Sash Clear Anodized Sill Ext’, 0, FormatDimension(Width), 0, )

        If winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse _
           winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            ' The price from this lookup alone is what history records as this step's amount.
            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill Ext", "0", dblTempPrice, 0, 0, m_iPriceBookID)
            dblPrice = dblTempPrice
            ' Adds onto the Brickmould value left by the blocks above; keep it after them.
            dblTempPrice += winPMC.GetPriceModValue("Brickmould")

            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "+", 63795, dblPrice, False)
        End If

        'QV45 Frame, Sill Finish:Champagne Anodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension: Brickmould  += LookupPricingTable( ‘Panel SL Wide Sash Champagne Anodized Sill Ext’, 0, FormatDimension(Width), 0, )
        'QV45 Frame, Sill Finish:Champagne Anodized,QV11 Frame, Anodized Sill Extension:1 1/4" Anodized Sill Extension - Loose: Brickmould  += LookupPricingTable( ‘Panel SL Wide Sash Champagne Anodized Sill Ext’, 0, FormatDimension(Width), 0, )

        If winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse _
           winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Then
            Dim dblPrice As Single
            Dim dblTempPrice As Single

            'NumberFormatted Dimensions are Width
            dblTempPrice = winPMC.ContainingUnit.Width

            dblTempPrice = DataAccess.LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill Ext", "0", dblTempPrice, 0, 0, m_iPriceBookID)
            dblPrice = dblTempPrice
            ' Same ordering rule: a champagne extension price is added to the brickmould price
            ' already stored.
            dblTempPrice += winPMC.GetPriceModValue("Brickmould")

            winPMC.SetPriceModValue("Brickmould", dblTempPrice)


            AddPricingHistory("Brickmould", dblTempPrice, iUnit, -1, -1, -1, "+", 63796, dblPrice, False)
        End If
    End Sub

    '<LOOKUP COLUMN transfer>
    '*** START table #51162: ''Lookup atrium doors'' on the CA PriceBook
    ' Lookup Table Rule(s): 1
    ' Channel Match Lookup(s): 0
    ' Lookup Column Rules(s): 1

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R62979(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        '( iPType <> ProductTypes.PTAtriumByPella )

        If (winProps.iPType <> ProductTypes.PTAtriumByPella) Then
            ' Every product type except PTAtriumByPella goes on to rule R62968 with the same
            ' arguments. For Atrium units this rule changes nothing.
            GeneratePriceMods_PB7_R62968(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
