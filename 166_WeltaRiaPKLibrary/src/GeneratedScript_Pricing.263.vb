Imports System
Imports System.Math
Imports System.Windows.Forms
Imports WeltaRia
Imports WeltaRia.Data
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports ZALDETIA.CorpDB

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices the interior frame extension from the unit's width. A charge is set only when the
    ''' application method is "Applied 3 Sides" or "Applied 4 Sides", the material is "PVC
    ''' Capped Inside" or "Wood Inside", and both questions are visible. Any other answer leaves
    ''' the mod unset and writes no history.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77265(ByVal wsProps As WindowSetInfo_PB9, _
                                                                                        ByVal winProps As WindowInfo_PB9, _
                                                                                        ByVal gaProps As GrilleAppInfo_PB9, _
                                                                                        ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                                                                        ByVal iUnit As Integer)

        ' *************************************************************************
        ' This section was auto-generated and should not be edited directly
        ' *************************************************************************

        ' Extended Interior Frame

        ' Possible return values:
        ' 'Applied 3 Sides'
        ' 'Applied 4 Sides'
        ' *************************************************************************
        ' End auto-generated code section
        ' *************************************************************************

        ' Interior Frame Extension
        If winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) Then


            ' The 3 and 4 side blocks test the same answer against different text, so at most
            ' one of them runs.
            Dim ldPrice As Single, ldUnitSizeMult As Single
            'PVC Capped Inside TJ2-34 to TJ2-2 3 Sides
            If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) Then
                ' The unit's width is the dimension that picks the row in the price table.
                ldUnitSizeMult = winPMC.ContainingUnit.Width()
                ' m_iPriceBookID keeps the lookup inside the active price book. The table name
                ' must match the price book entry for PVC on 3 sides.
                ldPrice = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 PVC 3 Sides", "0", ldUnitSizeMult, 0.0F, , m_iPriceBookID)
                'original value stored before formulas
                Dim val As Single = ldPrice
                ' Every branch in both methods writes to the same mod name, "Interior Frame
                ' Extension".
                winPMC.SetPriceModValue("Interior Frame Extension", ldPrice)
                'SR 78065 (SR 40061)
                Me.AddPricingHistory("Interior Frame Extension", ldPrice, iUnit, , , , "=", 78065, val)
            End If

            ' Wood Inside TJ2-34 to TJ2-2 3 Sides
            If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) Then
                ' The material answers are checked one after the other, but one answer can
                ' match only one of them, so a single price is stored.
                ldUnitSizeMult = winPMC.ContainingUnit.Width()
                'Wood Inside TJ2-34 to TJ2-2 3 Sides
                ldPrice = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 WOOD 3 Sides", "0", ldUnitSizeMult, 0.0F, , m_iPriceBookID)
                'original value stored before formulas
                Dim val As Single = ldPrice
                ' val is copied before this call so the history keeps the looked-up price. No
                ' formula runs in between, so both values are the same here.
                winPMC.SetPriceModValue("Interior Frame Extension", ldPrice)
                'SR 78066 (SR 40061)
                Me.AddPricingHistory("Interior Frame Extension", ldPrice, iUnit, , , , "=", 78066, val)
            End If

        End If

        ' Interior Frame Extension
        If winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) Then

            ' These variables are scoped to this block, apart from the ones in the 3 sides
            ' block.
            Dim ldPrice As Single, ldUnitSizeMult As Single
            ' PVC Capped Inside TJ2-34 to TJ2-2 4 Sides
            If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) Then
                ldUnitSizeMult = winPMC.ContainingUnit.Width()
                ' Same lookup by width, with the PVC 4 sides table.
                ldPrice = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 PVC 4 Sides", "0", ldUnitSizeMult, 0.0F, , m_iPriceBookID)
                'original value stored before formulas
                Dim val As Single = ldPrice
                ' The record numbers in the history calls differ for each branch (78065 to
                ' 78070). That shows which table set the price.
                winPMC.SetPriceModValue("Interior Frame Extension", ldPrice)
                'SR 78067 (SR 40061)
                Me.AddPricingHistory("Interior Frame Extension", ldPrice, iUnit, , , , "=", 78067, val)
            End If

            'Wood Inside TJ2-34 to TJ2-2 4 Sides
            If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) Then
                ldUnitSizeMult = winPMC.ContainingUnit.Width()
                ldPrice = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 WOOD 4 Sides", "0", ldUnitSizeMult, 0.0F, , m_iPriceBookID)
                'original value stored before formulas
                Dim val As Single = ldPrice
                winPMC.SetPriceModValue("Interior Frame Extension", ldPrice)
                'SR 78068 (SR 40061)
                Me.AddPricingHistory("Interior Frame Extension", ldPrice, iUnit, , , , "=", 78068, val)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Same two application methods, but no check on the interior frame material. Each method
    ''' has one fixed table.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77266(ByVal wsProps As WindowSetInfo_PB9, _
                                                                                        ByVal winProps As WindowInfo_PB9, _
                                                                                        ByVal gaProps As GrilleAppInfo_PB9, _
                                                                                        ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                                                                        ByVal iUnit As Integer)

        ' *************************************************************************
        ' This section was auto-generated and should not be edited directly
        ' *************************************************************************

        ' Extended Interior Frame

        ' Possible return values:
        ' 'Applied 3 Sides'
        ' 'Applied 4 Sides'
        ' *************************************************************************
        ' End auto-generated code section
        ' *************************************************************************

        ' Interior Frame Extension
        If winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) Then


            Dim ldPrice As Single, ldUnitSizeMult As Single
            '2 to 12 3 Sides Pricing GSM TO CHD3/CSM TO CHD3
            ldUnitSizeMult = winPMC.ContainingUnit.Width()
            ' This uses the "2 to 12" 3 sides table, priced by width in the active price book.
            ldPrice = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 2 to 12 3 Sides", "0", ldUnitSizeMult, 0.0F, , m_iPriceBookID)
            'original value stored before formulas
            Dim val As Single = ldPrice
            winPMC.SetPriceModValue("Interior Frame Extension", ldPrice)
            'SR 78069 (Sr 40061)
            Me.AddPricingHistory("Interior Frame Extension", ldPrice, iUnit, , , , "=", 78069, val)
        End If


        ' Interior Frame Extension
        If winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) Then

            Dim ldPrice As Single, ldUnitSizeMult As Single
            '2 to 12 4 Sides Pricing GSM TO CHD3/CSM TO CHD3
            ldUnitSizeMult = winPMC.ContainingUnit.Width()
            ' The 4 sides counterpart of the "2 to 12" table.
            ldPrice = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 2 to 12 4 Sides", "0", ldUnitSizeMult, 0.0F, , m_iPriceBookID)
            'original value stored before formulas
            Dim val As Single = ldPrice
            winPMC.SetPriceModValue("Interior Frame Extension", ldPrice)
            'SR 78070 (Sr 40061)
            Me.AddPricingHistory("Interior Frame Extension", ldPrice, iUnit, , , , "=", 78070, val)
        End If


    End Sub




End Class
