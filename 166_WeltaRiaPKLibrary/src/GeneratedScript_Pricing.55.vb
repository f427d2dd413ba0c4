' Computes width-based price modifiers for the unit that contains a window, with one branch per
' combination of frame answers. Each branch reads answers and visibility flags from the window
' properties. It passes the containing unit's width, a pricing table name and the current price
' book ID to DataAccess.LookupPricingDim. It then stores the result on the PriceModContainer under
' a fixed modifier name and records an AddPricingHistory entry. One routine only dispatches on the
' window's series ID to one of two J-trim routines, which differ in the tables they read. Branches
' are separate If blocks rather than ElseIf chains, so every block that matches runs, in source
' order, against the same container.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices the interior frame extension in two groups. The first four blocks fire when the
    ''' other-jamb-extension answer mentions Interior. They pick a table by application method (3 or
    ''' 4 sides) and interior material, and only one of them can match because each tests one exact
    ''' pair of answers. The other six blocks key on the custom numeric extension width instead. A
    ''' window can match one block from each group; both then run, and the custom-width block is the
    ''' last one to call SetPriceModValue.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60179(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both are Single. dRealValue first holds the width used as the lookup key and is then
        ' overwritten with the lookup result, so AddPricingHistory receives the looked-up value in
        ' two of its arguments.
        Dim dLookedUpValue, dRealValue As Single

        ' IsNullOrEmpty must come first: AndAlso stops there on a null answer, so IndexOf is never
        ' called on Nothing. The Interior test is a case-insensitive substring match, so any
        ' answer containing that word anywhere qualifies. Each answer tested must also have its
        ' question visible.
        If Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer) AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Me.IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            ' The key is the containing unit's width, not a width stored on the window itself.
            dRealValue = winPMC.ContainingUnit.Width

            ' Every lookup in this class passes the same fixed "0", 0.0! and Nothing arguments, so
            ' only the table name, the width and the price book ID vary between calls.
            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 8 1-4  9 1-4 PVC 3 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            ' All ten blocks write to this one modifier name, so a later matching block's call
            ' follows an earlier one under the same key.
            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            ' Each block passes its own number, 60177 here down to 60168 in the last block, so a
            ' history entry shows which branch produced it.
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60177, dRealValue)
        End If

        ' Identical to the block above except for the material answer, so these two cannot both
        ' match.
        If Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer) AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Me.IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 8 1-4  9 1-4 Wd 3 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60176, dRealValue)
        End If

        ' This is the four-sided counterpart of the first block. The application-method answer can
        ' equal only one of the two literals, so the 3-sided and 4-sided blocks never both fire.
        If Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer) AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Me.IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 8 1-4  9 1-4 PVC 4 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60175, dRealValue)
        End If

        ' Wood, four-sided: the last of the four answer-driven blocks.
        If Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer) AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Me.IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 8 1-4  9 1-4 Wd 4 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60174, dRealValue)
        End If

        ' The custom-width band is half-open, (2, 12]. A width of 2.0 belongs to the lower band,
        ' 12.0 is included and 12.5 matches nothing. This band does not test the interior material
        ' or the other-jamb answer, so one table per side count serves both materials.
        If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            dRealValue = winPMC.ContainingUnit.Width

            ' The custom width only chooses the table. The value looked up is still keyed by the
            ' containing unit's width.
            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 2 to 12 3 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60173, dRealValue)
        End If

        ' Same (2, 12] band, four-sided table.
        If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 2 to 12 4 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60172, dRealValue)
        End If

        ' The lower band is (0.75, 2], so a custom width of 0.75 or less reaches no custom-width
        ' block. Unlike the upper band, this one splits by material as well as by side count,
        ' giving four tables. Example: 1.5 with Applied 3 Sides and PVC Capped Inside picks this
        ' block.
        If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 3-4 to 2 PVC 3 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60171, dRealValue)
        End If

        ' Same band and side count as the block above, wood material.
        If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 3-4 to 2 WD 3 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60170, dRealValue)
        End If

        ' Same band, four sides, PVC material.
        If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 3-4 to 2 PVC 4 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60169, dRealValue)
        End If

        ' Same band, four sides, wood material; the last block, so its modifier value is the final
        ' one written when it matches.
        If winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75! AndAlso Me.IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Me.IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) AndAlso winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Me.IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int Ext 3-4 to 2 WD 4 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior Frame Extension", dLookedUpValue)
            Me.AddPricingHistory("Interior Frame Extension", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60168, dRealValue)
        End If
    End Sub

    ''' <summary>
    ''' Chooses a J-trim table from the answer text alone. Unlike the other routines it tests no
    ''' visibility flag, so a stored answer counts whether or not its question is shown.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60218(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Give a price modifier to the unit containing the window based on the size of the window, for the Interior PVC J Trim Price Mod
        Dim dLookedUpValue, dRealValue As Single

        ' An answer other than the two literals in this routine adds neither a modifier nor a
        ' history entry.
        If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides" Then
            ' The containing unit's width keys the lookup, as in the frame-extension routine.
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Slider PVC Int J moulding 3-4 3 sides", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            ' This routine writes the same modifier name as the two series J-trim routines below.
            ' If more than one of them runs on one container, each writes under Interior PVC J
            ' Trim.
            winPMC.SetPriceModValue("Interior PVC J Trim", dLookedUpValue)
            Me.AddPricingHistory("Interior PVC J Trim", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 59394, dRealValue)
        End If

        ' The two literals are different strings, so at most one of these two blocks runs.
        If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides" Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Slider PVC Int J moulding 3-4 4 sides", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior PVC J Trim", dLookedUpValue)
            Me.AddPricingHistory("Interior PVC J Trim", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 59395, dRealValue)
        End If
    End Sub

    ''' <summary>
    ''' Only dispatches and computes nothing itself. Series IDs 4 and 5 go to one J-trim routine,
    ''' and 6, 2 and 19 go to the other. Any other ID leaves the container and the history
    ''' untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60193(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Give a price modifier to the unit containing the window based on the size of the window, for the Interior PVC J Trim Price Mod

        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 Then
            GeneratePriceMods_PB4_R60197(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Tested independently of the check above, but the two ID sets do not overlap, so at most
        ' one callee runs for a window.
        If winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 Then
            GeneratePriceMods_PB4_R60194(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Reached from the series dispatcher for IDs 4 and 5. It follows the same two-block pattern as
    ''' the other J-trim routines and differs only in its table names and history numbers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60197(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Give a price modifier to the unit containing the window based on the size of the window, for the Interior PVC J Trim Price Mod
        Dim dLookedUpValue, dRealValue As Single

        ' Both blocks leave dRealValue as the lookup result before history is written, matching
        ' every other branch in the class.
        If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides" Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 3 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior PVC J Trim", dLookedUpValue)
            ' A successful match adds one modifier write and one history entry per call. Calling
            ' the routine twice for the same unit records the history twice.
            Me.AddPricingHistory("Interior PVC J Trim", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60196, dRealValue)
        End If

        If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides" Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 4 Sd", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior PVC J Trim", dLookedUpValue)
            Me.AddPricingHistory("Interior PVC J Trim", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60195, dRealValue)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart reached for series 6, 2 and 19, differing from the series 4 and 5 routine only
    ''' in its table names and history numbers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60194(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Give a price modifier to the unit containing the window based on the size of the window, for the Interior PVC J Trim Price Mod
        Dim dLookedUpValue, dRealValue As Single

        ' An answer that matches neither literal leaves the J-trim modifier unset by this routine.
        If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "3 sides" Then
            dRealValue = winPMC.ContainingUnit.Width

            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int J 3 Sides", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior PVC J Trim", dLookedUpValue)
            Me.AddPricingHistory("Interior PVC J Trim", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60192, dRealValue)
        End If

        If winProps.QV14_Frame_InteriorPVCJTrim34Answer = "4 Sides" Then
            dRealValue = winPMC.ContainingUnit.Width

            ' Four-sided table for this series group; like every lookup here, its result depends
            ' on the unit width and the current price book.
            dLookedUpValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int J 4 Sides", "0", dRealValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dRealValue = dLookedUpValue

            winPMC.SetPriceModValue("Interior PVC J Trim", dLookedUpValue)
            Me.AddPricingHistory("Interior PVC J Trim", dLookedUpValue, iUnit, -1, SubUnitTypes.yTComponentsAndHw, -1, "=", 60191, dRealValue)
        End If
    End Sub

End Class
