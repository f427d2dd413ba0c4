' Two price-mod rules for one window unit, each setting the "Paint - Slab, Glass Moulding and
' Sweep (U)" mod from the price book according to how the exterior and interior fiberglass slab
' painting questions were answered. Each branch uses the window's iPType as the lookup key and the
' base class price book ID to fetch a Single from DataAccess.LookupPricingAttr. It then stores
' that value in the PriceModContainer and adds a pricing history entry with its own rule number.
' The second rule also uses a custom condition whose result is cached on winProps behind a not-set
' flag, so its later branches reuse one evaluation.
Option Strict Off
Option Explicit On

Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.PKEnums

Imports WeltaRia.MethodInjection
Imports WeltaRia.JITInjection
Imports WeltaRia.ComponentInjection
Imports WeltaRia.Expressions.ExpressionEnums

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' The two branches need different interior answers when the exterior is "Paint", so at most
    ''' one fires. If both answers are "No Paint", or either question is hidden, the mod is left
    ''' untouched and no history is added.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74117(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim val2 As Single
        Dim val1 As Single
        Dim sPriceModLookup As String = ""
        Dim sPriceModAttachment As String = ""
        Dim sParentPMName As String = ""

        ' An answer counts only while its question is visible. For example, exterior "Paint" with
        ' interior "No Paint" is true, and the reverse is also true, so painting exactly one side
        ' selects the one-color parent mod.
        If ((((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting))))) OrElse (((((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting)))))) Then
            sPriceModLookup = winProps.iPType
            sPriceModAttachment = String.Empty
            sParentPMName = "Paint - One Color (New)"
            ' The parent price mod name picks the price book row, and iPType narrows it. The
            ' attachment is always empty on this path.
            val1 = Me.DataAccess.LookupPricingAttr(sParentPMName, "0", sPriceModLookup, sPriceModAttachment, MyBase.m_iPriceBookID)
            val2 = val1
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", val1)
            ' The rule tag 74115 separates this branch's history entry from the both-sides branch
            ' below, which uses 74116. The same looked-up value is passed as both val1 and val2.
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", val1, iUnit, -1, SubUnitTypes.eAdd, -1, "=", 74115, val2, False)
        End If


        ' Requires both questions visible and answered "Paint", so it cannot overlap the one-side
        ' branch above.
        If (((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting)))) Then
            sPriceModLookup = winProps.iPType
            sPriceModAttachment = String.Empty
            sParentPMName = "Paint - Ext_Int One Color (New)"
            val1 = Me.DataAccess.LookupPricingAttr(sParentPMName, "0", sPriceModLookup, sPriceModAttachment, MyBase.m_iPriceBookID)
            val2 = val1
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", val1)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", val1, iUnit, -1, SubUnitTypes.eAdd, -1, "=", 74116, val2, False)
        End If
    End Sub

    ''' <summary>
    ''' The one-side case matches the rule above, but the both-sides case is split by the custom
    ''' condition. A true result picks the Ext_Int one-color parent, and a false result picks the
    ''' two-color parent. Since only one of the three branches can write, the mod is set at most
    ''' once per call.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74121(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim val2 As Single
        Dim val1 As Single
        Dim sPriceModLookup As String = ""
        Dim sPriceModAttachment As String = ""
        Dim sParentPMName As String = ""
        Dim bCondition As Boolean

        If ((((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting))))) OrElse (((((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting)))))) Then
            sPriceModLookup = winProps.iPType
            sPriceModAttachment = String.Empty
            sParentPMName = "Paint - One Color (New)"
            val1 = Me.DataAccess.LookupPricingAttr(sParentPMName, "0", sPriceModLookup, sPriceModAttachment, MyBase.m_iPriceBookID)
            val2 = val1
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", val1)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", val1, iUnit, -1, SubUnitTypes.eAdd, -1, "=", 74118, val2, False)
        End If


        ' AndAlso short-circuits, so the custom condition below is evaluated only when both sides
        ' are painted.
        bCondition = (((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting))))
        If bCondition Then
            ' The flag is cleared after the first evaluation, so the cached CF_ value is reused by
            ' the next block and by any later rule reading the same winProps.
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            bCondition = winProps.CF_IsProductOneColor_Slab_CompareEI
        End If
        If bCondition Then
            sPriceModLookup = winProps.iPType
            sPriceModAttachment = String.Empty
            sParentPMName = "Paint - Ext_Int One Color (New)"
            val1 = Me.DataAccess.LookupPricingAttr(sParentPMName, "0", sPriceModLookup, sPriceModAttachment, MyBase.m_iPriceBookID)
            val2 = val1
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", val1)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", val1, iUnit, -1, SubUnitTypes.eAdd, -1, "=", 74119, val2, False)
        End If


        ' The base test is recomputed here because bCondition was overwritten by the custom
        ' result. The cache guarantees CustomCondition is not called a second time.
        bCondition = (((winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)))) AndAlso (((winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso (IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting))))
        If bCondition Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            ' The negation makes this branch the complement of the one above, so when both sides
            ' are painted exactly one of the two writes.
            bCondition = Not winProps.CF_IsProductOneColor_Slab_CompareEI
        End If
        If bCondition Then
            sPriceModLookup = winProps.iPType
            sPriceModAttachment = String.Empty
            ' A two-color parent is used when the custom condition reports that the exterior and
            ' interior are not one color.
            sParentPMName = "Paint - Ext_Int 2 Colors (New)"
            val1 = Me.DataAccess.LookupPricingAttr(sParentPMName, "0", sPriceModLookup, sPriceModAttachment, MyBase.m_iPriceBookID)
            val2 = val1
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", val1)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", val1, iUnit, -1, SubUnitTypes.eAdd, -1, "=", 74120, val2, False)
        End If
    End Sub

End Class
