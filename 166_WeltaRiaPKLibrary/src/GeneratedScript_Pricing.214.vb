' Prices the trim options of a transom frame. It tests the configured answers in winProps and
' writes named price modifiers into winPMC, adding a pricing-history entry for each write. R70996
' sets the brickmould or nail fin modifier, using flat amounts for rectangles and a width-based
' table for other shapes, and R70998 sets interior capping. R70997 prices the interior jamb
' extension and, depending on the exterior frame material, calls at most one of R74904 (Wood),
' R74902 (PVC) or R74903 (Aluminum Capped Outside) for exterior capping and extension. Every block
' puts the same fltTemp amount into both the modifier and the history entry. Table lookups use the
' price book in m_iPriceBookID, and sizes come from winPMC.ContainingUnit.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets the 'Transom Brickmould or Nail Fin' modifier for a transom frame. The first four
    ''' blocks require a rectangle and test answers that all differ from one another, so at most one
    ''' of them fires. The last block requires a non-rectangular shape with 'Special BM for Shapes'.
    ''' When no block matches, this method writes nothing for the modifier.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R70996(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        ' fltTemp holds the amount being built in the current block; fltExtPrice repeats it as the
        ' extended price passed to the history call.
        Dim fltTemp As Single
        Dim fltExtPrice As Single
        '("Trans Wood BM, Ext Sill 1 1/4"", QV22_Frame_BrickmouldorNailFinAnswer)
        If (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4""") _
            OrElse (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, 1 1/2""") _
            OrElse (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "2"" Wood Brickmould") Then
            '("PriceMods.Trans Wood BM, Ext Sill 1 1/4"")
            '-Begin Price Section-
            fltTemp = 0
            ' AndAlso binds tighter than OrElse, so each of the three condition lines above is a
            ' complete test of frame type, shape and answer. In the answer literals a doubled
            ' quote is one inch-mark character, so the first answer ends in 1 1/4 followed by a
            ' single quote. Starting at 0 and adding 42 gives a flat 42 that does not depend on
            ' size.
            fltTemp = fltTemp + 42
            ' The extended price equals the modifier amount here because the amount is flat.
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", fltTemp)
            ' The history entry repeats the modifier name and amount and passes the unit index
            ' iUnit, the operator '=' and a number that differs for each block in this file. It
            ' also passes -1 in the other numeric positions, cast to SubUnitTypes where that type
            ' is required.
            Me.AddPricingHistory("Transom Brickmould or Nail Fin", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71397, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Wood BM, ESill 1 1/4"", QV22_Frame_BrickmouldorNailFinAnswer)
        If (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""") _
            OrElse (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""") _
            OrElse (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""") Then
            '("PriceMods.Trans Wood BM, ESill 1 1/4"")
            '-Begin Price Section-
            fltTemp = 0
            ' Same pattern as the block above, with a flat 95 for the three PVC capped wood
            ' brickmould answers.
            fltTemp = fltTemp + 95
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", fltTemp)
            Me.AddPricingHistory("Transom Brickmould or Nail Fin", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71398, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans PVC BM, Ext Sill 1 1/4"", QV22_Frame_BrickmouldorNailFinAnswer)
        If (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""") _
            OrElse (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""") _
            OrElse (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""") Then
            '("PriceMods.Trans PVC BM, Ext Sill 1 1/4"")
            '-Begin Price Section-
            fltTemp = 0
            ' Flat 129 for the three PVC brickmould answers, which include the nail fin and J-Trim
            ' variants.
            fltTemp = fltTemp + 129
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", fltTemp)
            Me.AddPricingHistory("Transom Brickmould or Nail Fin", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71399, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Nail Fin Only", QV22_Frame_BrickmouldorNailFinAnswer)
        If (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape = WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only") Then
            '("PriceMods.Trans Nail Fin Only")
            '-Begin Price Section-
            fltTemp = 0
            ' Flat 57 when the answer is exactly 'Nail Fin Only'. A single answer is tested, so
            ' this block has no OrElse grouping.
            fltTemp = fltTemp + 57
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", fltTemp)
            Me.AddPricingHistory("Transom Brickmould or Nail Fin", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71400, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Special BM for Shapes", QV22_Frame_BrickmouldorNailFinAnswer)
        If (winProps.iPType = ProductTypes.PT_TransomFrame) AndAlso (winProps.iShape <> WindowTypes.Rectangle) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes") Then
            '("PriceMods.Trans Special BM for Shapes")
            '("LookupPricingDim(Transom Shaped - Brickmould,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = winPMC.ContainingUnit.Width
            ' Shaped transoms are priced by size, not by a flat amount. Unlike the other lookups
            ' in this file, the raw ContainingUnit.Width goes straight into LookupPricingDim
            ' without the 0.01 rounding step of CalculateOtherPricingVariable. The lookup result
            ' replaces the width in fltTemp, so fltTemp holds a size before this line and a price
            ' after it.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Shaped - Brickmould", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Brickmould or Nail Fin", fltTemp)
            Me.AddPricingHistory("Transom Brickmould or Nail Fin", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71404, fltExtPrice, False)
            '-End Price Section-
        End If
    End Sub

    ''' <summary>
    ''' Routes exterior pricing by exterior frame material, then prices the interior jamb extension.
    ''' The three material tests compare against different strings, so at most one helper runs; any
    ''' other answer skips exterior pricing here. The helpers write modifier names different from
    ''' 'Transom Interior Extension', so running them first leaves the extension results below
    ''' unchanged.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R70997(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        Dim fltTemp As Single
        Dim fltExtPrice As Single
        '("Trans Ext Price ExtFrameMaterial", QV25_Frame_ExteriorFrameMaterialAnswer)
        If (winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood") Then
            ' Wood exterior: R74904 prices interior PVC capping and the wood exterior extension.
            Call GeneratePriceMods_PB8_R74904(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC") Then
            ' PVC exterior: R74902 prices PVC exterior capping and, when a custom exterior
            ' extension width is given, the PVC extension.
            Call GeneratePriceMods_PB8_R74902(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") Then
            ' Aluminum capped exterior: R74903 does the same with the aluminium tables.
            Call GeneratePriceMods_PB8_R74903(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '("Trans Other Interior Extension", QV4_Frame_JambWidthAnswer)
        If (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue = 2) Then
            '("PriceMods.Trans Other Interior Extension")
            '("LookupPricingDim(Transom Rect ? Wood Interior Frame Extension 2,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' The three interior extension blocks split the custom width into exactly 2, between 0
            ' and 2 exclusive, and above 2, each with its own table. For example, 1.5 selects the
            ' 'less 2' table, 2.5 the 'more 2' table, and 0 or a negative value matches none, so
            ' no interior extension is written. Frame Width is computed from the containing unit
            ' in dimension set 1 with OutputFormatted rounding at 0.01, then replaced in fltTemp
            ' by the looked-up price.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Wood Interior Frame Extension 2", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Extension", fltTemp)
            Me.AddPricingHistory("Transom Interior Extension", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71411, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Other Interior Extension less than 2", QV4_Frame_JambWidthAnswer)
        If (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue < 2) AndAlso (winProps.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 0) Then
            '("PriceMods.Trans Other Interior Extension less than 2")
            '("LookupPricingDim(Transom Rect ? Wood Interior Frame Extension less 2,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' Both bounds are strict, so exactly 2 goes to the block above and 0 is excluded here.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Wood Interior Frame Extension less 2", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Extension", fltTemp)
            Me.AddPricingHistory("Transom Interior Extension", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71412, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Other Interior Extension more than 2", QV4_Frame_JambWidthAnswer)
        If (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 2) Then
            '("PriceMods.Trans Other Interior Extension more than 2")
            '("LookupPricingDim(Transom Rect ? Wood Interior Frame Extension more 2,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' Only values strictly above 2 reach this table. The three ranges do not overlap, so
            ' each call writes at most one interior extension price.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Wood Interior Frame Extension more 2", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Extension", fltTemp)
            Me.AddPricingHistory("Transom Interior Extension", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71413, fltExtPrice, False)
            '-End Price Section-
        End If
    End Sub

    ''' <summary>
    ''' Prices a wood exterior frame; in this file it is called only from R70997 when the exterior
    ''' material is 'Wood'. Its two blocks are independent of each other. Interior capping depends
    ''' only on the interior material answer. The exterior extension needs the custom jamb width
    ''' answer and an exterior extension answer other than 'None' or 'Unanswered'.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74904(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        Dim fltTemp As Single
        Dim fltExtPrice As Single
        '("Trans Interior Cap PVC", QV20_Frame_InteriorFrameMaterialAnswer)
        If (winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") Then
            '("PriceMods.Trans Interior Cap PVC")
            '("LookupPricingDim(Transom Rect Wood Interior Capping,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' The amount comes from the wood interior capping table, looked up by rounded Frame
            ' Width. R70998 also writes 'Transom Interior Capping', so the two methods share that
            ' modifier name.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Wood Interior Capping", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Capping", fltTemp)
            Me.AddPricingHistory("Transom Interior Capping", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71405, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Ext. Extension - Wood", QV4_Frame_JambWidthAnswer, QV30_Frame_CustomExteriorJambExtensionWidthAnswer, QV25_Frame_ExteriorFrameMaterialAnswer)
        If (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "None") AndAlso (winProps.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered") AndAlso (winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood") Then
            '("PriceMods.Trans Ext. Extension - Wood")
            '("LookupPricingDim(Transom Rect. Wood - Ext. Extension - Wood,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' The exterior material test repeats the caller's 'Wood' condition, so on that path it
            ' always passes. The extension is priced only when the exterior extension answer is
            ' neither 'None' nor 'Unanswered'.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect. Wood - Ext. Extension - Wood", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Exterior Extension", fltTemp)
            Me.AddPricingHistory("Transom Exterior Extension", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71408, fltExtPrice, False)
            '-End Price Section-
        End If
    End Sub

    ''' <summary>
    ''' Prices a PVC exterior; in this file it is called from R70997 when the exterior material is
    ''' 'PVC'. It always writes 'Transom Exterior Capping' and may also write 'Transom Exterior
    ''' Extension'.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74902(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        Dim fltTemp As Single
        Dim fltExtPrice As Single
        '("PriceMods.Trans Ext. Cap PVC")
        Dim bElseIf24153_1 As Boolean = False
        ' bElseIf24153_1 is set to False just above and nothing changes it, so this block runs on
        ' every call and the capping price is always written.
        If Not bElseIf24153_1 Then
            '("LookupPricingDim(Transom Rect. Wood - Exterior Capping - PVC,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect. Wood - Exterior Capping - PVC", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Exterior Capping", fltTemp)
            ' Capping and extension use different modifier names, so the extension block below
            ' leaves the capping amount as written.
            Me.AddPricingHistory("Transom Exterior Capping", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71406, fltExtPrice, False)

            '-End Price Section-
        End If
        '("Trans Ext. Extension - PVC", QV4_Frame_JambWidthAnswer, QV30_Frame_CustomExteriorJambExtensionWidthAnswer)
        If (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered") AndAlso (winProps.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "None") Then
            '("PriceMods.Trans Ext. Extension - PVC")
            '("LookupPricingDim(Transom Rect. Wood - Ext. Extension - PVC,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' The material is not tested again here because the caller chose this method by
            ' material. The extension is priced only with the custom jamb width answer and an
            ' exterior extension answer other than 'Unanswered' or 'None'.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect. Wood - Ext. Extension - PVC", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Exterior Extension", fltTemp)
            Me.AddPricingHistory("Transom Exterior Extension", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71409, fltExtPrice, False)
            '-End Price Section-
            '-End Price Section-
        End If

    End Sub

    ''' <summary>
    ''' Aluminium counterpart of R74902, called from R70997 when the exterior material is 'Aluminum
    ''' Capped Outside'. It follows the same order, capping first and then extension, using the
    ''' aluminium tables.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74903(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        Dim fltTemp As Single
        Dim fltExtPrice As Single
        '("PriceMods.Trans Ext. Cap Aluminium")
        Dim bElseIf24153_1 As Boolean = False
        ' As in R74902, the flag is False at this point, so aluminium capping is priced every time
        ' this method runs.
        If Not bElseIf24153_1 Then
            '("LookupPricingDim(Transom Rect. Wood - Exterior Capping - Aluminium,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect. Wood - Exterior Capping - Aluminium", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Exterior Capping", fltTemp)
            Me.AddPricingHistory("Transom Exterior Capping", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71407, fltExtPrice, False)

            '-End Price Section-
        End If
        '("Trans Ext. Extension - Aluminium", QV4_Frame_JambWidthAnswer, QV30_Frame_CustomExteriorJambExtensionWidthAnswer)
        If (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "None") AndAlso (winProps.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered") Then
            '("PriceMods.Trans Ext. Extension - Aluminium")
            '("LookupPricingDim(Transom Rect. Wood - Ext. Extension - Aluminium,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' For example, with the custom jamb width answer and any exterior extension answer
            ' other than the two excluded ones, Frame Width is rounded to 0.01 and looked up in
            ' the aluminium extension table. That price becomes both the modifier amount and the
            ' history amount.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect. Wood - Ext. Extension - Aluminium", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Exterior Extension", fltTemp)
            Me.AddPricingHistory("Transom Exterior Extension", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71410, fltExtPrice, False)
            '-End Price Section-
            '-End Price Section-
        End If

    End Sub

    ''' <summary>
    ''' Sets 'Transom Interior Capping' to zero for non-rectangular shapes and to a width-based
    ''' price for welded PVC frames capped inside. The three blocks are separate If statements, not
    ''' an ElseIf chain. The capping blocks do not test shape, so a non-rectangular welded PVC frame
    ''' capped inside passes the first block and then one capping block, which writes the same name
    ''' after the zero.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R70998(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        Dim fltTemp As Single
        Dim fltExtPrice As Single
        '("Trans No Int. Cap on Shapes", iShape)
        If (winProps.iShape <> WindowTypes.Rectangle) Then
            '("PriceMods.Trans No Int. Cap on Shapes")
            '-Begin Price Section-
            fltTemp = 0
            ' There is no addition step, so the amount stays 0. That zero is still written to the
            ' modifier and recorded in history.
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Capping", fltTemp)
            Me.AddPricingHistory("Transom Interior Capping", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71472, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Int. Cap Welded PVC9", QV20_Frame_InteriorFrameMaterialAnswer, QV147_Frame_TransomFrameMaterialAnswer, QV4_Frame_JambWidthAnswer, QV31_Frame_CustomJambOverallWidthFloatValue)
        If (winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC") AndAlso (winProps.QV4_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") _
            OrElse (winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC") AndAlso (winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75) Then
            '("PriceMods.Trans Int. Cap Welded PVC9")
            '("LookupPricingDim(Transom Rectangle- Int PVC Capping - 9.75 in.,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' Chooses the 9.75 in. table in two cases: when the jamb width answer is not the
            ' custom one, whatever QV31 holds, or when it is custom with an overall width up to
            ' and including 9.75. For example, a custom width of 9.75 lands here and 9.76 moves to
            ' the next block.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rectangle- Int PVC Capping - 9.75 in.", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Capping", fltTemp)
            Me.AddPricingHistory("Transom Interior Capping", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71473, fltExtPrice, False)
            '-End Price Section-
        End If
        '("Trans Int. Cap Welded PVC", QV147_Frame_TransomFrameMaterialAnswer, QV4_Frame_JambWidthAnswer, QV31_Frame_CustomJambOverallWidthFloatValue,QV20_Frame_InteriorFrameMaterialAnswer)
        If (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC") AndAlso (winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 9.75) AndAlso (winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 13.25) AndAlso (winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") Then
            '("PriceMods.Trans Int. Cap Welded PVC")
            '("LookupPricingDim(Transom Rectangle- Int. PVC Capping - 12.25 in.,0,Frame Width,,,,)")
            '-Begin Price Section-
            fltTemp = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DimensionSet_1, RoundingDirections.OutputFormatted, 0.01, RoundingDirections.OutputFormatted, 0.01, "Frame Width")
            ' Covers custom widths above 9.75 up to and including 13.25, using the table named for
            ' 12.25 in. A custom width of 14 matches neither capping block, so only the shape
            ' block can write this modifier in that case.
            fltTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rectangle- Int. PVC Capping - 12.25 in.", "0", fltTemp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            fltExtPrice = fltTemp
            winPMC.SetPriceModValue("Transom Interior Capping", fltTemp)
            Me.AddPricingHistory("Transom Interior Capping", fltTemp, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71474, fltExtPrice, False)
            '-End Price Section-
        End If
    End Sub
End Class
