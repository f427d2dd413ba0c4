' Prices the painting of a single window's slab from the color-finish answers stored on its
' properties. Each pricing method checks answers, and the visibility of their questions, and then
' looks up an amount with DataAccess.LookupPricingAttr in the current price book. It stores that
' amount in the window's PriceModContainer under the slab paint key and logs it with
' AddPricingHistory. R74166 only routes: it reads the paint-side answer and calls at most one
' other method. The one-color-versus-two-color decision is a custom condition, computed only while
' its not-set flag is True and then cached on winProps, so later methods reuse the value from
' whichever method reached it first.
Imports System
Imports WeltaRia.VSAPWebInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_Pricing
Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Prices slab paint from the interior slab color answer (Q76). Every branch writes the same
    ''' price-mod key, and their conditions keep them mutually exclusive: the first needs
    ''' "Unanswered", and the other two split a real answer on one cached Boolean.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74157(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim price, qty As Single
        Dim iPtype As String = ""
        Dim sSubDetType As String = ""
        Dim sAttr As String = ""
        If winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "Unanswered" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) Then
            If winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "No Paint" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - One Color (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74154, qty, False)
            End If
        End If
        ' Any answer other than "Unanswered" or "No Paint" counts as a real color choice, and it
        ' is priced by comparing the exterior and interior colors.
        If winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint" Then
            ' Lazy cache: the CFNotSet flag stays True until CustomCondition has run. Clearing the
            ' flag here makes the later block, and R74161 and R74164 on the same winProps, reuse
            ' this result. Because the condition is built from winPMC and the price book, its
            ' value reflects the container as it is at this first call.
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            ' True selects the single ext/int attribute, meaning exterior and interior are priced
            ' as one color.
            If winProps.CF_IsProductOneColor_Slab_CompareEI Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - Ext_Int One Color (New)"
                ' The lookup key combines the attribute name, the fixed "0", the window's product
                ' type and an empty sub-detail type, resolved within m_iPriceBookID.
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                ' The history call gets the looked-up value as both price and quantity, and each
                ' branch passes its own constant, 74155 here.
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74155, qty, False)
            End If
        End If
        ' This repeats the answer test above, so the block above has already filled the cache and
        ' the guard below finds the flag cleared.
        If winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint" Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            ' This negated test of the same cached value means a real color answer sets exactly
            ' one of the one-color and two-color prices. For example, a False condition selects "2
            ' Colors" and logs 74156.
            If Not winProps.CF_IsProductOneColor_Slab_CompareEI Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - Ext_Int 2 Colors (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74156, qty, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors R74157 but is driven by the exterior slab standard color answer (Q78), writing the
    ''' same key with constants 74158 to 74160. It shares the cached condition with R74157, so
    ''' pricing both on one window uses a single CustomCondition evaluation.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74161(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim price, qty As Single
        Dim iPtype As String = ""
        Dim sSubDetType As String = ""
        Dim sAttr As String = ""
        If winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) Then
            If winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - One Color (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74158, qty, False)
            End If
        End If
        ' If R74157 already ran for this window, the flag is already False and the stored
        ' comparison is reused without being recomputed.
        If winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint" Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            If winProps.CF_IsProductOneColor_Slab_CompareEI Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - Ext_Int One Color (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74159, qty, False)
            End If
        End If
        ' This is the second half of the one-color/two-color pair. The block above has already
        ' satisfied the guard, and a False cached value prices the two-color attribute.
        If winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint" Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            If Not winProps.CF_IsProductOneColor_Slab_CompareEI Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - Ext_Int 2 Colors (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74160, qty, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prices slab paint from the cached ext/int comparison alone, with no answer or visibility
    ''' test. Whenever this method runs, exactly one of the two attributes is priced.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74164(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim price, qty As Single
        Dim iPtype As String = ""
        Dim sSubDetType As String = ""
        Dim sAttr As String = ""
        ' Fills the cache if no earlier method has done so. After this, the flag is False and the
        ' stored Boolean decides both tests below.
        If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
            winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
        End If
        If winProps.CF_IsProductOneColor_Slab_CompareEI Then
            iPtype = winProps.iPType
            sSubDetType = ""
            sAttr = "Paint - Ext_Int One Color (New)"
            price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
            qty = price
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74162, qty, False)
        End If
        ' The flag was cleared just above, so this guard is passed over and the stored value stays
        ' as computed.
        If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
            winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
        End If
        ' This is the complement of the one-color test above: a cached False skips that block and
        ' lands here, logging 74163.
        If Not winProps.CF_IsProductOneColor_Slab_CompareEI Then
            iPtype = winProps.iPType
            sSubDetType = ""
            sAttr = "Paint - Ext_Int 2 Colors (New)"
            price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
            qty = price
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74163, qty, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes fiberglass slab painting by the paint-side answer (Q66) and the exterior fiberglass
    ''' painting answer (Q80), passing all six arguments through unchanged. Q66 holds a single
    ''' answer and each test compares it with a different literal, so at most one method is called
    ''' per invocation.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74166(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Exterior-only paint requires Q80 to be "Paint" and both questions to be visible.
        If winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) Then
            If winProps.QV66_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) Then
                GeneratePriceMods_PB8_R74167(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) Then
            If winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) Then
                GeneratePriceMods_PB8_R74169(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The same-color case is not gated on Q80 here, because R74172 checks both Q80 and Q82
        ' itself.
        If winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) Then
            GeneratePriceMods_PB8_R74172(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Like the exterior and interior cases, the different-colors case needs Q80 to be "Paint".
        If winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) Then
            If winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) Then
                GeneratePriceMods_PB8_R74176(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prices one paint color for exterior-only painting.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74167(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim price, qty As Single
        Dim iPtype As String = ""
        Dim sSubDetType As String = ""
        Dim sAttr As String = ""
        ' This repeats the caller's Q80 test, so it always passes when reached from R74166, and
        ' the one-color price is set and logged with 74165.
        If winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) Then
            iPtype = winProps.iPType
            sSubDetType = ""
            sAttr = "Paint - One Color (New)"
            price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
            qty = price
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74165, qty, False)
        End If
    End Sub

    ''' <summary>
    ''' Prices one paint color for interior-only painting.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74169(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim price, qty As Single
        Dim iPtype As String = ""
        Dim sSubDetType As String = ""
        Dim sAttr As String = ""
        If winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint) Then
            ' On top of the Q66 test, the interior fiberglass answer (Q82) must also be "Paint"
            ' with its question visible; otherwise nothing is priced.
            If winProps.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q82_ColorFinish_InteriorFiberglassSlabPainting) Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - One Color (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74168, qty, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prices the same-color case by checking which fiberglass slab faces are painted: Q80 for the
    ''' exterior and Q82 for the interior.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74172(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim price, qty As Single
        Dim iPtype As String = ""
        Dim sSubDetType As String = ""
        Dim sAttr As String = ""
        ' When exactly one face is painted, the plain one-color price applies. For example, Q80
        ' "Paint" with Q82 "No Paint", or the reverse, both visible, logs 74170. If both are "No
        ' Paint", or either question is hidden, neither block here runs.
        If (winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) AndAlso winProps.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winProps.Q82_ColorFinish_InteriorFiberglassSlabPainting)) OrElse (winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) AndAlso winProps.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q82_ColorFinish_InteriorFiberglassSlabPainting)) Then
            iPtype = winProps.iPType
            sSubDetType = ""
            sAttr = "Paint - One Color (New)"
            price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
            qty = price
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74170, qty, False)
        End If
        ' When both faces are painted, the ext/int one-color attribute applies instead and 74171
        ' is logged. This cannot overlap the block above, which needs one answer to be "No Paint".
        If winProps.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q80_ColorFinish_ExteriorFiberglassSlabPainting) Then
            If winProps.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q82_ColorFinish_InteriorFiberglassSlabPainting) Then
                iPtype = winProps.iPType
                sSubDetType = ""
                sAttr = "Paint - Ext_Int One Color (New)"
                price = DataAccess.LookupPricingAttr(sAttr, "0", iPtype, sSubDetType, m_iPriceBookID)
                qty = price
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", price)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", price, iUnit, -1, -1, -1, "=", 74171, qty, False)
            End If
        End If
    End Sub


End Class
