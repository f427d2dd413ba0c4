' Prices the interior frame extension of one window unit from its configured answers, using ten
' independent rule blocks. Each block folds several answer-and-visibility tests into one flag.
' When the flag ends nonzero, the block looks up a price by the containing unit's width in a named
' pricing table for the current price book. It then passes that price to the container's
' SetPriceModValue under "Interior Frame Extension" and adds a pricing history entry. The first
' four blocks key on the jamb extension width answer naming "Interior", and the other six key on
' the custom width value.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Only winProps, winPMC and iUnit are read, so wsProps and gaProps are accepted but unused
    ''' here. At most one of the first four blocks can match, because each pairs one application
    ''' method with one material by equality. At most one of the last six can match, because their
    ''' width ranges (2, 12] and (0.75, 2] do not overlap and again pair distinct values. A call can
    ''' therefore set the same price mod name twice, and the later block's value is passed last.
    ''' </summary>
    <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB4_R60190(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
  'Pricebook 4: Parent R60190
    Dim iFrameExtnWideHeight As Integer = 0
    ' Nothing assigned to a Single is 0.
    Dim fExtWidth As Single = Nothing
    Dim fPriceModValue As Single = 0
    ' IndexOf with InvariantCultureIgnoreCase matches "Interior" anywhere in the answer, in any
    ' letter case. The IsNullOrEmpty guard comes first, so AndAlso stops before IndexOf runs on a
    ' null answer. The answer counts only when IsVisible returns true for its question.
    If (Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer)) AndAlso (winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) > -1) AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' The flag is tested first, so AndAlso skips the answer and visibility checks once an earlier
    ' test in the block has failed.
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' Material is the last test of this block, and here it selects the PVC capped three-sided
    ' table.
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' A nonzero flag means all three tests in this block passed.
    If iFrameExtnWideHeight <> 0 Then
      ' The unit width, not the custom extension width, is the lookup key for every table in this
      ' method.
      fExtWidth = winPMC.ContainingUnit.Width
      ' The DirectCast needs this instance to be a VSAPKLibrary at run time and otherwise throws
      ' InvalidCastException. The lookup uses m_iPriceBookID, the second key "0" and zero for the
      ' other numeric argument.
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 PVC 3Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      ' After this line fExtWidth holds the looked-up price, so that history argument receives the
      ' same value as fPriceModValue rather than the width.
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      ' Each block passes its own number, counting down from 60189 to 60180 through the method, so
      ' the history shows which block produced the entry.
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60189, fExtWidth, False)
    End If
    ' Same three tests as the block above, but with wood as the material; for a given answer only
    ' one of the two can pass.
    If (Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer)) AndAlso (winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) > -1) AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 WD 3 Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60188, fExtWidth, False)
    End If
    ' Blocks three and four repeat the same pattern for four-sided application.
    If (Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer)) AndAlso (winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) > -1) AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 PVC 4Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60187, fExtWidth, False)
    End If
    If (Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer)) AndAlso (winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) > -1) AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 WD 4 Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60186, fExtWidth, False)
    End If
    ' The custom width blocks do not read the jamb extension width answer, so one of them can
    ' match alongside one of the first four blocks.
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' Together with the previous test this keeps widths in (2, 12]. A width of 2.0 fails here,
    ' 12.0 passes, and 12.5 fails the first test.
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' Blocks five and six test only the application method, not the material, so PVC and wood
    ' share one table for each side count.
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 2 to 12 3Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60185, fExtWidth, False)
    End If
    ' Block six repeats the same width range for four-sided application.
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 2 to 12 4Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60184, fExtWidth, False)
    End If
    ' The last four blocks cover (0.75, 2]. A width of 2.0 lands here rather than in the blocks
    ' above, and 0.75 itself matches no block. For example, 1.5 with three sides and PVC reaches
    ' the wide sash table.
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' Unlike blocks five and six, the small width range again splits by material.
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      ' Only this small-width combination uses the wide sash table; the other three small-width
      ' blocks reuse the tables named in blocks two, three and four.
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 3-4 to 2 PVC 3 Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60183, fExtWidth, False)
    End If
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      ' Same table as block two, so a wood three-sided unit can get this lookup from both groups
      ' in one call, each logged under its own number.
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 WD 3 Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60182, fExtWidth, False)
    End If
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' Block nine covers a small width, four sides and PVC capped material, and reuses block
    ' three's table.
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 PVC 4Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60181, fExtWidth, False)
    End If
    If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75!) AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    If (iFrameExtnWideHeight <> 0) AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
      iFrameExtnWideHeight = 1
    Else
      iFrameExtnWideHeight = 0
    End If
    ' Block ten covers a small width, four sides and wood. As the final block, a match here is the
    ' last value passed for the price mod name in this call.
    If iFrameExtnWideHeight <> 0 Then
      fExtWidth = winPMC.ContainingUnit.Width
      fPriceModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Int Ext 8 1-4 9 1-4 WD 4 Sd", CStr(0), fExtWidth, CSng(0), Nothing, m_iPriceBookID)
      fExtWidth = fPriceModValue
      winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
      AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60180, fExtWidth, False)
    End If
  End Sub

End Class
