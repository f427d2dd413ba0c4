' Works out price book 1 pricing modifiers for one unit: transom interior and exterior capping,
' transom extensions and the lite price. Each routine tests answers held on winProps (product
' type, shape code, transom frame material, jamb width choice and frame materials). When a rule
' matches, it looks up a price keyed by the containing unit's width, stores it in winPMC under a
' modifier name, and records a pricing history entry tagged with a rule number. Several blocks
' write the same modifier name, so when more than one matches, the value left depends on call
' order and on how SetPriceModValue combines values. R56990 sets the lite price and passes the
' same arguments on to R56991 (which picks a routine by shape code), R64822 or R64819.
Imports System.Math

Imports WeltaRia.PKLibrary.GeneratedScriptHelpers
Imports WeltaRia.Data
Imports WeltaRia.Core
Imports WeltaRia.CoreObjects
Imports WeltaRia.VSAProtoKitInterfaces
Imports WeltaRia.DataAccessInterface
Imports System.Runtime.InteropServices
Imports System.Convert

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "Overrides for Pricebook 1"

#Region "Pricing Mods for PriceBook 1"


    ''' <summary>
    ''' Prices the capping and extension modifiers for a rectangular (iShape = 1) wood transom when
    ''' iPType is 1. Each block has its own quantity variable but shares fltPriceMod, which is only
    ''' meaningful inside the block that just assigned it. The blocks are grouped into three sets:
    ''' capping for standard jamb widths, exterior extensions, and interior extensions.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R56956(ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Pricing Mod named ¤Transom Capping - Pricing Mods¤ goes here
        Dim fltPriceMod As Single
        'Pricing Mod named ¤Transom Rectangle- Wood Interior Capping¤ goes here
        Dim fltQty As Single


        ' Interior capping applies only when the jamb width is a standard choice and the inside is
        ' PVC capped. For example, a wood transom with a standard jamb but an inside material
        ' other than "PVC Capped Inside" skips this block.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" _
    AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then

            ' The unit width is the quantity the pricing table is keyed on; it is also saved in
            ' the history entry so the charge can be traced back to its input.
            fltQty = winPMC.ContainingUnit.Width
            ' Looks up the price in the named pricing-dimension table for the current price book,
            ' using the fixed key "0" and the width as the lookup value.
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect Wood Interior Capping", "0", _
                                   fltQty, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Interior Capping", fltPriceMod)
            ' The history entry carries the modifier name, the price, the unit index, three -1
            ' placeholders, the "=" operator, this rule's number and the width that was used.
            Me.AddPricingHistory("Transom Interior Capping", fltPriceMod, iUnit, -1, -1, -1, "=", 56957, fltQty)
        End If


        'Pricing Mod named ¤Transom Rectangle- Wood Exterior Capping¤ goes here
        Dim fltQty0 As Single
        ' Exterior capping is split by exterior material. This block needs "PVC" and the next
        ' needs "Aluminum Capped Outside", so at most one of the two writes "Transom Exterior
        ' Capping".
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" _
    AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" Then

            fltQty0 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect. Wood - Exterior Capping - PVC", "0", _
                                   fltQty0, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Exterior Capping", fltPriceMod)
            Me.AddPricingHistory("Transom Exterior Capping", fltPriceMod, iUnit, -1, -1, -1, "=", 17187, fltQty0)
        End If


        'Pricing Mod named ¤Transom Rectangle- Wood Exterior Capping Alum.¤ goes here
        Dim fltQty1 As Single
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" _
    AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then

            fltQty1 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect. Wood - Exterior Capping - Aluminium", "0", _
                                   fltQty1, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Exterior Capping", fltPriceMod)
            Me.AddPricingHistory("Transom Exterior Capping", fltPriceMod, iUnit, -1, -1, -1, "=", 17116, fltQty1)
        End If


        'Pricing Mod named ¤Transom Rectangle- Wood Ext. Extension¤ goes here
        Dim fltQty2 As Single
        ' Exterior extensions need the "Other (Jamb Extension Included)" jamb choice and a real
        ' extension width, so both "None" and "Unanswered" are excluded. Unlike the PVC block
        ' below, this wood block and the aluminium block do not test the transom frame material.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "None" _
    AndAlso winProps.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered" _
    AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood" Then

            fltQty2 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect. Wood - Ext. Extension - Wood", "0", _
                                   fltQty2, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Exterior Extension", fltPriceMod)
            Me.AddPricingHistory("Transom Exterior Extension", fltPriceMod, iUnit, -1, -1, -1, "=", 16793, fltQty2)
        End If


        'Pricing Mod named ¤Transom Rectangle- Wood Ext. Extension PVC¤ goes here
        Dim fltQty3 As Single
        ' Same as the wood extension block but for a PVC exterior. Because QV25 holds one answer,
        ' the three extension blocks cannot all match at once.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered" _
    AndAlso winProps.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "None" _
    AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" Then

            fltQty3 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect. Wood - Ext. Extension - PVC", "0", _
                                   fltQty3, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Exterior Extension", fltPriceMod)
            Me.AddPricingHistory("Transom Exterior Extension", fltPriceMod, iUnit, -1, -1, -1, "=", 17180, fltQty3)
        End If


        'Pricing Mod named ¤Transom Rectangle- Wood Ext. Extension Alum.¤ goes here
        Dim fltQty4 As Single
        ' Aluminium exterior extension, priced from its own table under the shared "Transom
        ' Exterior Extension" name.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "None" _
    AndAlso winProps.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered" _
    AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then

            fltQty4 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect. Wood - Ext. Extension - Aluminium", "0", _
                                   fltQty4, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Exterior Extension", fltPriceMod)
            Me.AddPricingHistory("Transom Exterior Extension", fltPriceMod, iUnit, -1, -1, -1, "=", 17151, fltQty4)
        End If


        'Pricing Mod named ¤Transom Rectangle Wood Interior Frame Extension 2¤ goes here
        Dim fltQty5 As Single
        ' The interior extension is chosen by the numeric interior extension width: exactly 2
        ' here, above 0 and below 2 in the next block, above 2 in the last. A width of 1.5 picks
        ' the "less 2" table, and a width of 0 or less matches none of them.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue = 2 Then

            fltQty5 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect Wood Interior Frame Extension 2", "0", _
                                   fltQty5, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Interior Extension", fltPriceMod)
            Me.AddPricingHistory("Transom Interior Extension", fltPriceMod, iUnit, -1, -1, -1, "=", 57023, fltQty5)
        End If


        'Pricing Mod named ¤Transom Rectangle Wood Interior Frame Extension less 2¤ goes here
        Dim fltQty6 As Single
        ' Both bounds are strict, so a value of exactly 2 falls only to the block above and a
        ' value of 0 is left unpriced.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue < 2 _
    AndAlso winProps.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 0 Then

            fltQty6 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect Wood Interior Frame Extension less 2", "0", _
                                   fltQty6, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Interior Extension", fltPriceMod)
            Me.AddPricingHistory("Transom Interior Extension", fltPriceMod, iUnit, -1, -1, -1, "=", 57024, fltQty6)
        End If


        'Pricing Mod named ¤Transom Rectangle Wood Interior Frame Extension more 2¤ goes here
        Dim fltQty7 As Single
        ' Anything above 2, for example 3.5, is priced from the "more 2" table.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 Then

            fltQty7 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rect Wood Interior Frame Extension more 2", "0", _
                                   fltQty7, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Interior Extension", fltPriceMod)
            Me.AddPricingHistory("Transom Interior Extension", fltPriceMod, iUnit, -1, -1, -1, "=", 57025, fltQty7)
        End If

    End Sub
    ''' <summary>
    ''' Sets the interior capping for welded PVC transoms by overall custom jamb width. It first
    ''' forces a zero capping charge for any shape other than rectangular.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R57030(ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fltPriceMod As Single
        ' For non-rectangular shapes the interior capping is set to 0. Its history entry omits the
        ' quantity argument because no width lookup is done.
        If winProps.iShape <> 1 Then
            
            'Pricing Mod named ¤Transom Capping Pricing Mod¤ goes here
            fltPriceMod = 0
            winPMC.SetPriceModValue("Transom Interior Capping", fltPriceMod)
            Me.AddPricingHistory("Transom Interior Capping", fltPriceMod, iUnit, -1, -1, -1, "=", 44535)
            
        End If


        'Pricing Mod named ¤Transom Rectangular Height 9.75 PVC Capping¤ goes here
        Dim fltQty As Single
        ' AndAlso binds tighter than OrElse, so this reads as (PVC capped inside and welded PVC
        ' and standard jamb) or (PVC capped inside and custom jamb and welded PVC and overall
        ' width at most 9.75). With a custom jamb of 9.75 the second group matches; with 10 it
        ' fails here and is left to the next block.
        If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" _
    OrElse winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" _
    AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.75 Then

            fltQty = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rectangle- Int PVC Capping - 9.75 in.", "0", _
                                   fltQty, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Interior Capping", fltPriceMod)
            Me.AddPricingHistory("Transom Interior Capping", fltPriceMod, iUnit, -1, -1, -1, "=", 57028, fltQty)
        End If


        'Pricing Mod named ¤Transom Rectangular Height 12.25 PVC Capping¤ goes here
        Dim fltQty0 As Single
        ' Covers custom overall jamb widths above 9.75 up to and including 13.25. For example, 12
        ' matches and 14 matches neither this block nor the one above, leaving whatever value the
        ' capping modifier already had.
        If winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" _
    AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
    AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.75 _
    AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 13.25 _
    AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then

            fltQty0 = winPMC.ContainingUnit.Width
            fltPriceMod = CDbl(DataAccess.LookupPricingDim("Transom Rectangle- Int. PVC Capping - 12.25 in.", "0", _
                                   fltQty0, 0, , _
                                   m_iPriceBookID))
            winPMC.SetPriceModValue("Transom Interior Capping", fltPriceMod)
            Me.AddPricingHistory("Transom Interior Capping", fltPriceMod, iUnit, -1, -1, -1, "=", 57029, fltQty0)
        End If

    End Sub
    ''' <summary>
    ''' Sets the "Lite Price" modifier for iPType 1 and then hands off to further routines. The
    ''' blocks run in order, so the last matching block decides which lite price was set last.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB1_R56990(ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Pricing Mod named ¤Lite Price¤ goes here
        Dim fltPriceMod As Single


        If winProps.iPType = 1 _
    AndAlso winProps.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" Then

            ' Resets then adds the fixed value 999998; the same value is passed as the history
            ' quantity since there is no lookup input.
            fltPriceMod = 0
            fltPriceMod += 999998.0F
            winPMC.SetPriceModValue("Lite Price", fltPriceMod)
            Me.AddPricingHistory("Lite Price", fltPriceMod, iUnit, -1, -1, -1, "=", 56989, fltPriceMod)
        End If


        ' Clear standard glazing that is visible on the unit sets the lite price to 0. This block
        ' runs after the one above, so a unit matching both ends with 0 written last.
        If winProps.iPType = 1 _
    AndAlso winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear" _
    AndAlso IsVisible(winProps.Q52_DoorPanel_StandardGlazingType) Then

            fltPriceMod = 0
            winPMC.SetPriceModValue("Lite Price", fltPriceMod)
            Me.AddPricingHistory("Lite Price", fltPriceMod, iUnit, -1, -1, -1, "=", 56988, fltPriceMod)
        End If


        ' Every iPType 1 unit goes through the shape dispatcher, whatever its glazing answers.
        If winProps.iPType = 1 Then
            Call GeneratePriceMods_PB1_R56991(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' Rectangular welded PVC and rectangular wood transoms each go to their own routine, and
        ' the two tests cannot both hold.
        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then

            Call GeneratePriceMods_PB1_R64822(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        If winProps.iPType = 1 _
    AndAlso winProps.iShape = 1 _
    AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood" Then

            Call GeneratePriceMods_PB1_R64819(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' Parsed as (custom door glass and visible) or frame height above 36. A unit with a frame
        ' height of 40 therefore gets 999998 even with clear glass, because this block runs after
        ' the clear-glass zero and does not test iPType.
        If winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" _
    AndAlso IsVisible(winProps.Q52_DoorPanel_StandardGlazingType) _
    OrElse winProps.DV66_FrameHeightValue > 36 Then

            fltPriceMod = 0
            fltPriceMod += 999998.0F
            winPMC.SetPriceModValue("Lite Price", fltPriceMod)
            Me.AddPricingHistory("Lite Price", fltPriceMod, iUnit, -1, -1, -1, "=", 61297, fltPriceMod)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the shape code alone. Because iShape holds a single value, at most one of the
    ''' four routines is called, and other shape codes call none.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB1_R56991(ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.iShape = 18 Then
            Call GeneratePriceMods_PB1_R61293(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iShape = 21 Then
            Call GeneratePriceMods_PB1_R61294(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iShape = 16 Then
            Call GeneratePriceMods_PB1_R61295(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iShape = 12 Then
            Call GeneratePriceMods_PB1_R61296(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#End Region

End Class
