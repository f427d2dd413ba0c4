' Sets a rectangular window's "Base Price" price mod from its frame height, transom/frame material
' and base jamb depth answers. Eight guarded blocks cover wood frames in two jamb-depth groups (4
' 9/16" or 5 1/2", and 6 9/16" or 7 1/4") and four height bands up to 36". Each block that matches
' looks up a width-keyed pricing table, writes the result into the unit's PriceModContainer and
' records a pricing history entry. The bands and depth groups do not overlap, so at most one table
' block matches. A final Mastergrain Frame block runs last and can overwrite that value with a
' fixed amount.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Proposal Grid Pricing Methods"
    ''' <summary>
    ''' Reads only winProps, winPMC and iUnit, and reports its result only through
    ''' winPMC.SetPriceModValue and AddPricingHistory. If no block's condition holds, this method
    ''' does not set "Base Price". Examples are a non-wood frame, a frame height over 36", or a jamb
    ''' depth other than the four listed answers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R56917(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'BASE PRICE

        Dim ReplaceDimValue As Single
        ' Holds the value passed as the last numeric argument of each history entry; in every
        ' block it is a copy of ReplaceDimValue, taken once that value is final.
        Dim SaveDimValue As Single
        ' Passed to each table lookup and reset to Nothing before every call.
        Dim returnCode As WeltaRia.Data.PricingReturnCodes

        'Frame Height (Q66) <= 11 7/8"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 4 9/16" or 5 1/2"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 11.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 11.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "5 1/2""")) _
        ) Then

            ' The unit width is the key for the lookup below. The table's result then replaces it
            ' in the same variable, so after the lookup ReplaceDimValue no longer holds a width.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            ' Cleared so this lookup does not start with a return code left by an earlier block.
            returnCode = Nothing
            ' The cast reaches DataAccess on this instance and throws InvalidCastException if the
            ' object is not a VSAPKLibrary. The table name carries this block's depth group and
            ' height band; the lookup also takes "0", the width, 0.0 and m_iPriceBookID.
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H06", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            ' Taken after the lookup, so the history gets the looked-up price and not the width.
            SaveDimValue = ReplaceDimValue

            ' Replaces rather than adds: whatever "Base Price" held before is overwritten by the
            ' looked-up value.
            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            ' Records the same value under the "=" operation with this block's own numeric
            ' identifier, so each table block leaves a history entry that can be told apart.
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 15719, SaveDimValue, False)

        End If

        '11 7/8" < Frame Height (Q66) <= 19 7/8"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 4 9/16" or 5 1/2"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 11.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 19.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 11.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 19.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "5 1/2""")) _
        ) Then

            ' Height band (11.875, 19.875]: a frame of exactly 11.875" was taken by the previous
            ' block, while 11.9" lands here.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ' Same width-keyed lookup as the first block, against the H12 table of the 4 9/16"/5
            ' 1/2" group.
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H12", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            ' Only the table name and the history identifier differ from the first block; the
            ' write and history steps are identical.
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56915, SaveDimValue, False)

        End If

        '19 7/8" < Frame Height (Q66) <= 27 7/8"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 4 9/16" or 5 1/2"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 19.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 27.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 19.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 27.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "5 1/2""")) _
        ) Then

            ' Band (19.875, 27.875]. A 24" wood frame with a 5 1/2" jamb matches the parenthesised
            ' second half of the condition, because AndAlso binds tighter than OrElse and each
            ' half is tested as a whole.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ' Uses the H20 table for this band.
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H20", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56918, SaveDimValue, False)

        End If

        '27 7/8" < Frame Height (Q66) <= 36"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 4 9/16" or 5 1/2"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 27.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 36.0!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 27.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 36.0!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "5 1/2""")) _
        ) Then

            ' Last band of this depth group, (27.875, 36]. A 36" frame still matches because the
            ' upper bound is inclusive, while 36.1" matches no table block at all.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ' Uses the H28 table for frames up to 36".
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H28", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56919, SaveDimValue, False)

        End If

        'Frame Height (Q66) <= 11 7/8"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 6 9/16" or 7 1/4"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 11.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "6 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 11.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "7 1/4""")) _
        ) Then

            ' The second depth group starts here, repeating the four height bands with 6 9/16" or
            ' 7 1/4". A 10" wood frame with a 7 1/4" jamb fails every earlier block on depth and
            ' matches this one.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ' The "6-7" tables are separate from the "4-5" ones, so the same width can price
            ' differently in each depth group.
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H06", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56921, SaveDimValue, False)

        End If

        '11 7/8" < Frame Height (Q66) <= 19 7/8"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 6 9/16" or 7 1/4"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 11.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 19.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "6 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 11.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 19.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "7 1/4""")) _
        ) Then

            ' Example: for a 15" wood frame with a 6 9/16" jamb, 15 is above 11.875 and not above
            ' 19.875. Only this block fires, and the 6-7 H12 table is used.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H12", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            ' Each block writes its history entry right after its SetPriceModValue, so the entry
            ' always matches the value just stored.
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56922, SaveDimValue, False)

        End If

        '19 7/8" < Frame Height (Q66) <= 27 7/8"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 6 9/16" or 7 1/4"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 19.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 27.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "6 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 19.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 27.875!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "7 1/4""")) _
        ) Then

            ' Band (19.875, 27.875] for the deeper jambs; the lookup key is again the unit width.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H20", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56923, SaveDimValue, False)

        End If

        '27 7/8" < Frame Height (Q66) <= 36"
        'Transom/Frame Material (Q154) is Wood
        'Base Jamb Depth (Q32) is 6 9/16" or 7 1/4"
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 27.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 36.0!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "6 9/16""") OrElse _
        (CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.DV66_FrameHeightValue > 27.875!) AndAlso _
        CBool(winProps.DV66_FrameHeightValue <= 36.0!) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") AndAlso _
        CBool(winProps.QV32_Frame_BaseJambDepthAnswer = "7 1/4""")) _
        ) Then

            ' Final table block. Any wood frame taller than 36" or with another jamb answer
            ' reaches the Mastergrain check below with "Base Price" not set by this method.
            ReplaceDimValue = winPMC.ContainingUnit.Width

            returnCode = Nothing
            ReplaceDimValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H28", "0", ReplaceDimValue, 0.0!, returnCode, m_iPriceBookID)
            SaveDimValue = ReplaceDimValue

            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            ' Uses its own history identifier, like every other block.
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 56924, SaveDimValue, False)

        End If

        'Parameter Mastergrain Frame is selected for Q139_UnitType
        'Transom/Frame Material Parameter is Wood for Q154
        If ( _
        CBool(winProps.iPType = ProductTypes.Window) AndAlso _
        CBool(winProps.iShape = WindowTypes.Rectangle) AndAlso _
        CBool(winProps.QV139_UnitType_MastergrainFrameAnswer = "Mastergrain Frame") AndAlso _
        IsVisible(winProps.Q139_UnitType_MastergrainFrame) AndAlso _
        CBool(winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood") _
        ) Then

            ' Starts from zero, so the result does not depend on the width or on any table price
            ' set above.
            ReplaceDimValue = 0!

            ' Yields a fixed 999999. The block requires the Mastergrain Frame answer, that
            ' question being visible, and wood material, but checks neither height nor jamb depth.
            ReplaceDimValue = ReplaceDimValue + 999999!
            SaveDimValue = ReplaceDimValue

            ' Runs after all table blocks, so for a wood Mastergrain unit it replaces any table
            ' price set earlier in this call. For example, a 15" unit with a 7 1/4" jamb first
            ' gets the 6-7 H12 price and then this value.
            winPMC.SetPriceModValue("Base Price", ReplaceDimValue)
            ' In that case the history holds two "Base Price" entries, the table's first and this
            ' one second.
            AddPricingHistory("Base Price", ReplaceDimValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 76992, SaveDimValue, False)

        End If

    End Sub
#End Region

End Class
