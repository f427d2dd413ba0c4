' Sets the window's "Transom Brickmould or Nail Fin" price modifier from the product type, the
' shape and the brickmould-or-nail-fin answer, and logs each change through AddPricingHistory.
' GeneratePriceMods_PB1_R56952 runs a fixed sequence of independent If blocks. Each block that
' matches computes a value and writes it into the PriceModContainer it is given. Blocks logged
' with "=" replace the stored modifier, while the single "+" block reads what an earlier block
' stored and adds to it, so the order of the blocks matters. Inputs that match no block leave the
' modifier as it was before the call.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' The shape tests, the width split and the distinct answer strings keep the "=" blocks apart,
    ''' so at most one of them fires per call. Only the circular "Nail Fin Only" case can also reach
    ''' the "+" block.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R56952(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso binds tighter than OrElse, so each OrElse branch is a complete conjunction. A
        ' circular window whose answer is any of the three wood brickmould strings gets a flat 11.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, 1 1/2""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "2"" Wood Brickmould" Then
            Dim pricevalue As Single = 0
            Dim initialprice As Single
            ' The value is built up from zero. initialprice captures the amount this block
            ' contributes before any stacking, and AddPricingHistory receives it next to the final
            ' value.
            pricevalue = pricevalue + 11
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            ' "=" in the history matches the plain SetPriceModValue above, which replaces whatever
            ' the modifier held.
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 16247, initialprice, False)
        End If

        ' Circular windows with any PVC capped wood brickmould answer get 25.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" Then
            Dim pricevalue As Single = 0
            Dim initialprice As Single
            pricevalue = pricevalue + 25
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 56953, initialprice, False)
        End If

        ' Circular windows with one of these PVC brickmould answers get 34. The same three strings
        ' are priced by frame width for non-circular shapes further down.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            Dim pricevalue As Single = 0
            Dim initialprice As Single
            pricevalue = pricevalue + 34
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 56954, initialprice, False)
        End If

        ' "Nail Fin Only" sets a base of 15 that the next block may add to, so this block must
        ' stay ahead of it.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" Then

            Dim pricevalue As Single = 0
            Dim initialprice As Single
            pricevalue = pricevalue + 15
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 56955, initialprice, False)
        End If

        ' This block needs the same answer and also needs Q20 to be visible. A visible question
        ' ends at 15 + 21 = 36, while a hidden one leaves 15.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q20_Frame_BrickmouldorNailFin) Then

            Dim pricevalue As Single = 0
            Dim initialprice As Single
            pricevalue = pricevalue + 21
            initialprice = pricevalue
            ' initialprice keeps the 21 for the history, while pricevalue becomes the running
            ' total read back from the container.
            pricevalue = pricevalue + winPMC.GetPriceModValue("Transom Brickmould or Nail Fin")
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            ' "+" records that this entry added to the earlier value instead of replacing it.
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "+", 16250, initialprice, False)
        End If

        ' Non-circular windows with a "Welded PVC" transom frame and a PVC brickmould answer are
        ' priced by frame width. This only happens when the free frame-width field is visible, so
        ' a hidden field matches neither width block and leaves the modifier untouched.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.Circle AndAlso winProps.DV67_FrameWidthValue <= 70 AndAlso IsVisible(winProps.D67_FrameWidthFree) AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.Circle AndAlso winProps.DV67_FrameWidthValue <= 70 AndAlso IsVisible(winProps.D67_FrameWidthFree) AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.Circle AndAlso winProps.DV67_FrameWidthValue <= 70 AndAlso IsVisible(winProps.D67_FrameWidthFree) AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            Dim pricevalue As Single = 0
            Dim initialprice As Single
            ' A width of 70 or less, including exactly 70, gets 86.
            pricevalue = pricevalue + 86
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 17953, initialprice, False)
        End If

        ' This mirrors the previous block but requires a width above 70, so the two never both
        ' fire. For example, a width of 72 gets 140.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.Circle AndAlso winProps.DV67_FrameWidthValue > 70 AndAlso IsVisible(winProps.D67_FrameWidthFree) AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.Circle AndAlso winProps.DV67_FrameWidthValue > 70 AndAlso IsVisible(winProps.D67_FrameWidthFree) AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.Circle AndAlso winProps.DV67_FrameWidthValue > 70 AndAlso IsVisible(winProps.D67_FrameWidthFree) AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then
            Dim pricevalue As Single = 0
            Dim initialprice As Single
            pricevalue = pricevalue + 140
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 57022, initialprice, False)
        End If

        ' A circular window with "Special BM for Shapes" is priced from a lookup instead of a
        ' constant.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iShape = WindowTypes.Circle AndAlso winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then
            ' pricevalue starts as the containing unit's width, which is the dimension passed to
            ' the lookup. The looked-up price then overwrites it.
            Dim pricevalue As Single = winPMC.ContainingUnit.Width
            Dim initialprice As Single
            ' The lookup runs under the name "Transom Shaped - Brickmould" in the current price
            ' book, m_iPriceBookID. Its result replaces the modifier outright.
            pricevalue = Me.DataAccess.LookupPricingDim("Transom Shaped - Brickmould", "0", pricevalue, 0, Nothing, m_iPriceBookID)
            initialprice = pricevalue
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", pricevalue)
            AddPricingHistory("Transom Brickmould or Nail Fin", pricevalue, iUnit, -1, -1, -1, "=", 66147, initialprice, False)
        End If
    End Sub

End Class
