' Adds the Interior Frame Extension price modifier for a slider window unit. It picks a
' width-based pricing table from the window's answer on how the interior jamb extension is applied
' (3 or 4 sides) and, in the first two methods, the interior frame material (PVC capped or wood).
' When a block's conditions hold, it reads the containing unit's width and looks up a price in the
' price book held in m_iPriceBookID. It then stores that price on the price-mod container under
' one shared key and logs the same value to pricing history with the unit index. The three methods
' differ only in the table family they query and the integers they log.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "Generated code -- PriceMods"
    ''' <summary>
    ''' Tests four combinations of application method (Applied 3 Sides or Applied 4 Sides) and
    ''' material (PVC Capped Inside or Wide Inside) in turn. For fixed answers these conditions
    ''' exclude one another, so at most one lookup runs per call. Any other method or material
    ''' answer leaves the modifier unset here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59736(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso short-circuits, so IsVisible is only checked once the answer text matches. An
        ' answer still stored on a question that is not visible therefore adds no price.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            ' The material test is nested inside the method test, so both must hold. For example,
            ' Applied 3 Sides with PVC Capped Inside, both visible, selects the PVC 3 Sides table
            ' below.
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                ' Both start at -1. The lookup replaces FieldPrice and ExtValue is then copied
                ' from it, so the -1 only survives if the lookup itself returns it.
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                ' The width is taken from the unit that owns this price-mod container, not from
                ' winProps, so the table is read at the whole unit's width.
                dWidth = winPMC.ContainingUnit.Width
                ' Reads a price from the named table with the width as the only varying input; the
                ' other key and dimension arguments are fixed literals, and the current price book
                ' selects which prices apply.
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 PVC 3 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ' The history call logs the extended value separately from the field price; here
                ' they are the same number because no quantity or multiplier is applied.
                ExtValue = FieldPrice
                ' Every block in this file writes the same key, Interior Frame Extension, so the
                ' block that runs supplies the modifier's value.
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                ' Logs the looked-up price with the unit index and an "=" operator. The integer
                ' before ExtValue differs per block, so the history shows which branch produced
                ' the price.
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59740, ExtValue)
            End If
        End If
        ' Same 3-sided method with a wood interior: selects the Wood 3 Sides table and logs its
        ' own integer.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 Wood 3 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59739, ExtValue)
            End If
        End If
        ' 4-sided application with a PVC capped interior selects the PVC 4 Sides table.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 PVC 4 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59738, ExtValue)
            End If
        End If
        ' 4-sided application with a wood interior. For example, answers Applied 4 Sides and Wood
        ' Inside, both visible, reach only this block.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 Wood 4 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59737, ExtValue)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same four-way selection as the method above, but against the Int Ext 3-4 to 2 table family.
    ''' The wood tables here spell WOOD in upper case.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59741(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' 3-sided, PVC capped: the first of four mutually exclusive branches in this method.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                ' Same width-only lookup as above; only the table name changes between branches.
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 PVC 3 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59745, ExtValue)
            End If
        End If
        ' 3-sided with a wood interior selects the WOOD 3 Sides table.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 WOOD 3 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                ' Logs its own integer so this branch can be told apart in pricing history.
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59744, ExtValue)
            End If
        End If
        ' 4-sided with a PVC capped interior selects the PVC 4 Sides table.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 PVC 4 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59743, ExtValue)
            End If
        End If
        ' 4-sided with a wood interior. This is the last branch, so an unmatched material, such as
        ' one that is neither PVC capped nor wood, leaves this method without a price.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                Dim FieldPrice As Single
                Dim ExtValue As Single
                Dim iRetCode As PricingReturnCodes
                FieldPrice = -1.0!
                ExtValue = -1.0!
                iRetCode = 0
                Dim dWidth As Double
                dWidth = winPMC.ContainingUnit.Width
                FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 WOOD 4 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
                ExtValue = FieldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
                AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59742, ExtValue)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects only on the application method, not on the interior material, so any material, or a
    ''' hidden material question, still gets a price from the Int Ext 2 to 12 tables. Each block is
    ''' therefore one level deep.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59747(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Only the method answer and its visibility decide this branch. For example, Applied 3
        ' Sides, visible, always reaches the 3 Sides lookup here whatever winProps says about
        ' material.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            Dim FieldPrice As Single
            Dim ExtValue As Single
            Dim iRetCode As PricingReturnCodes
            FieldPrice = -1.0!
            ExtValue = -1.0!
            iRetCode = 0
            Dim dWidth As Double
            dWidth = winPMC.ContainingUnit.Width
            ' The table name has no material part, so one price list per side count covers every
            ' material in this range.
            FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 2 to 12 3 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
            ExtValue = FieldPrice
            winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
            ' The integer logged for the 3-sided branch is 59728, set apart from the 4-sided one
            ' below.
            AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59728, ExtValue)
        End If
        ' Excludes the block above for a fixed answer, so at most one Interior Frame Extension
        ' price is set per call.
        If winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            Dim FieldPrice As Single
            Dim ExtValue As Single
            Dim iRetCode As PricingReturnCodes
            FieldPrice = -1.0!
            ExtValue = -1.0!
            iRetCode = 0
            Dim dWidth As Double
            dWidth = winPMC.ContainingUnit.Width
            ' Same width-based lookup against the 4 Sides table of this family.
            FieldPrice = DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 2 to 12 4 Sides", "0", dWidth, 0.0F, iRetCode, m_iPriceBookID)
            ExtValue = FieldPrice
            winPMC.SetPriceModValue("Interior Frame Extension", FieldPrice)
            ' Logs 59729, so history entries from this method show which of its two branches ran.
            AddPricingHistory("Interior Frame Extension", FieldPrice, iUnit, -1.0!, WeltaRia.Data.ModelTypeConstants.ModelTypeGeneric, -1.0!, "=", 59729, ExtValue)
        End If
    End Sub
#End Region
End Class
