' Sets the window's "Paint - Slab, Glass Moulding and Sweep (U)" price modifier. It decides
' whether the slab is painted on one side only, on both sides in one color, or on both sides in
' two colors, then looks up the matching paint price in the price book. Each rule method reads the
' exterior and interior slab color answers and whether those questions are visible. It then picks
' one of three pricing attributes and looks it up for the window's product type and
' m_iPriceBookID. It writes the price into the container and records a pricing-history entry. The
' choice for two painted sides rests on the IsProductOneColor_Slab_CompareEI custom condition,
' which is evaluated only while winProps' not-set flag is true and is cached on winProps after
' that, so later rule methods reuse the stored result. GeneratePriceMods_PB1_R74097 dispatches on
' the paint answer to other rule methods, two of which write the one-color price unconditionally.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Chooses among three exclusive cases using both the exterior and the interior slab color
    ''' questions: exactly one side painted, both sides in one color, or both sides in two colors.
    ''' At most one block writes the modifier. Nothing is written when either question is hidden or
    ''' unanswered, or when both answers are "No Paint".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74129(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fRes As Single
        ' Lookup keys: sPrPC1 carries the product type as text, sPrPC2 stays empty and sPrPC3
        ' names the pricing attribute to fetch.
        Dim sPrPC1 As String = ""
        Dim sPrPC2 As String = ""
        Dim sPrPC3 As String = ""

        ' First one-sided case: the exterior is "No Paint" on a visible question, and the next two
        ' steps add that the interior is answered, visible and painted.
        Dim bConditionMap_38 As Boolean = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint") AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_39 As Boolean = (bConditionMap_38 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)


        Dim bConditionMap_40 As Boolean = (bConditionMap_39 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)

        ' The mirrored case starts false and is only evaluated when the first one failed. Both can
        ' never hold, because one needs the exterior to be "No Paint" and the other forbids it.
        Dim bConditionMap_41 As Boolean = False

        Dim bConditionMap_42 As Boolean = False

        Dim bConditionMap_43 As Boolean = False

        If Not bConditionMap_40 Then
            bConditionMap_41 = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)

            bConditionMap_42 = (bConditionMap_41 AndAlso CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)

            bConditionMap_43 = (bConditionMap_42 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer = "No Paint")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)
        End If

        ' Example: exterior "White" and interior "No Paint", both visible, fail the first chain at
        ' its first step but pass all three steps of the second, so the one-color paint price is
        ' used.
        Dim bMapRes_38 As Boolean = bConditionMap_40 OrElse bConditionMap_43


        If (bMapRes_38) Then
            ' The product type is turned into text to serve as the first lookup key; each paint
            ' lookup in this class uses the same key shape.
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - One Color (New)"

            ' The looked-up value is used twice: it is written as the modifier and it is passed as
            ' the recorded price in the history entry.
            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            ' Every paint rule in this class writes under this same modifier name, so the branch
            ' conditions are what keep one window from receiving more than one paint price here.
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            ' Each block in this class passes its own rule number, which lets history entries from
            ' different branches be told apart.
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74126, fPrice, False)

        End If


        ' Two-sided case: the exterior and interior are each answered, not "No Paint", and shown.
        ' This excludes everything the one-sided block accepted.
        Dim bConditionMap_46 As Boolean = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_47 As Boolean = (bConditionMap_46 AndAlso CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_48 As Boolean = (bConditionMap_47 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)


        Dim bConditionMap_49 As Boolean = (bConditionMap_48 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)

        Dim bMapRes_40 As Boolean = bConditionMap_49

        If bMapRes_40 Then
            ' The custom condition is only computed when both sides are painted. Clearing the
            ' not-set flag makes later checks, here and in the other rule methods, reuse the
            ' cached result instead of calling CustomCondition again.
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If

            ' Both sides painted and the custom condition true select the exterior/interior
            ' single-color price.
            bMapRes_40 = winProps.CF_IsProductOneColor_Slab_CompareEI
        End If


        If (bMapRes_40) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74127, fPrice, False)

        End If


        ' Rebuilds the same two-sided chain as the block above and differs only in requiring the
        ' cached condition to be false, so exactly one of these two blocks fires when both sides
        ' are painted.
        Dim bConditionMap_53 As Boolean = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_54 As Boolean = (bConditionMap_53 AndAlso CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_55 As Boolean = (bConditionMap_54 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)


        Dim bConditionMap_56 As Boolean = (bConditionMap_55 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)

        Dim bMapRes_41 As Boolean = bConditionMap_56

        If bMapRes_41 Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If

            ' A false custom condition selects the two-color price; the cache guarantees this
            ' reads the same value the previous block used.
            bMapRes_41 = CBool(winProps.CF_IsProductOneColor_Slab_CompareEI = False)
        End If


        If (bMapRes_41) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int 2 Colors (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74128, fPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Interior-only variant: it decides from the interior slab color question alone and never
    ''' looks at the exterior answer.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74133(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fRes As Single
        Dim sPrPC1 As String = ""
        Dim sPrPC2 As String = ""
        Dim sPrPC3 As String = ""

        ' Unlike the later checks, this one does not test visibility, so a stored "No Paint"
        ' answer gives the one-color price even if the question is hidden.
        Dim bConditionMap_60 As Boolean = CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer = "No Paint")

        If (bConditionMap_60) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74130, fPrice, False)

        End If


        ' Example: a visible interior answer "Red" fires the next block when the cached condition
        ' is true and the two-color block when it is false; "Unanswered" or a hidden question
        ' fires neither.
        Dim bConditionMap_61 As Boolean = CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)


        Dim bConditionMap_62 As Boolean = (bConditionMap_61 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)

        Dim bMapRes_42 As Boolean = bConditionMap_62

        If bMapRes_42 Then
            ' Same lazy, cached evaluation as in the other rule methods; whichever method runs
            ' first for this window pays for the CustomCondition call.
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If

            bMapRes_42 = winProps.CF_IsProductOneColor_Slab_CompareEI
        End If


        If (bMapRes_42) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74131, fPrice, False)

        End If


        Dim bConditionMap_65 As Boolean = CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)


        Dim bConditionMap_66 As Boolean = (bConditionMap_65 AndAlso CBool(winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)

        Dim bMapRes_43 As Boolean = bConditionMap_66

        If bMapRes_43 Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If

            ' Inverting the cached value makes this block the exact complement of the single-color
            ' block above for painted interiors.
            bMapRes_43 = CBool(winProps.CF_IsProductOneColor_Slab_CompareEI = False)
        End If


        If (bMapRes_43) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int 2 Colors (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74132, fPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Exterior-only counterpart of the interior method: it reads only the exterior slab color
    ''' question and its visibility.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74137(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fRes As Single
        Dim sPrPC1 As String = ""
        Dim sPrPC2 As String = ""
        Dim sPrPC3 As String = ""

        ' No visibility test here either, so a stored exterior "No Paint" answer alone selects the
        ' one-color price.
        Dim bConditionMap_69 As Boolean = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint")

        If (bConditionMap_69) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74134, fPrice, False)

        End If


        ' A painted exterior means the answer is set, not "No Paint", and the question is visible;
        ' the custom condition then splits this into one or two colors.
        Dim bConditionMap_70 As Boolean = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_71 As Boolean = (bConditionMap_70 AndAlso CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)

        Dim bMapRes_44 As Boolean = bConditionMap_71

        If bMapRes_44 Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If

            bMapRes_44 = winProps.CF_IsProductOneColor_Slab_CompareEI
        End If


        If (bMapRes_44) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74135, fPrice, False)

        End If


        Dim bConditionMap_74 As Boolean = CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)


        Dim bConditionMap_75 As Boolean = (bConditionMap_74 AndAlso CBool(winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")) AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)

        Dim bMapRes_45 As Boolean = bConditionMap_75

        If bMapRes_45 Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If

            ' False from the cached condition gives the two-color price, the exact complement of
            ' the block above.
            bMapRes_45 = CBool(winProps.CF_IsProductOneColor_Slab_CompareEI = False)
        End If


        If (bMapRes_45) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int 2 Colors (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74136, fPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Uses no color questions at all: it always reads the cached custom condition, evaluating it
    ''' first if needed, so every call writes exactly one of the two exterior/interior prices.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74140(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fRes As Single
        Dim sPrPC1 As String = ""
        Dim sPrPC2 As String = ""
        Dim sPrPC3 As String = ""

        If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
            winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
        End If

        ' Example: if the custom condition was already computed as False by an earlier rule
        ' method, that stored False is read here with no new evaluation, and only the two-color
        ' block below fires.
        Dim bConditionMap_78 As Boolean = winProps.CF_IsProductOneColor_Slab_CompareEI

        Dim bMapRes_46 As Boolean = bConditionMap_78


        If (bMapRes_46) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74138, fPrice, False)

        End If


        ' The not-set flag was already cleared above, so this reads the same stored value; the two
        ' branches therefore test one value and cannot both fire.
        If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
            winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
        End If

        Dim bConditionMap_81 As Boolean = winProps.CF_IsProductOneColor_Slab_CompareEI

        If (bConditionMap_81 = False) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - Ext_Int 2 Colors (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74139, fPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the paint answer. Each of the four conditions compares that single answer with
    ''' a different value, so at most one holds, and the matching rule method receives the same
    ''' arguments.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74097(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The "Exterior" branch checks the visibility of the exterior fiberglass slab painting
        ' question, not of the paint question itself.
        Dim bConditionMap_84 As Boolean = CBool(winProps.QV42_ColorFinish_PaintAnswer = "Exterior")


        Dim bConditionMap_86 As Boolean = (bConditionMap_84 AndAlso CBool(winProps.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint")) AndAlso IsVisible(winProps.Q116_ColorFinish_ExteriorFiberglassSlabPainting)

        If (bConditionMap_86) Then
            GeneratePriceMods_PB1_R74111(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' The interior branch tests the fiberglass painting question first; AndAlso skips the
        ' paint-answer comparison when that question is unanswered or hidden.
        Dim bConditionMap_87 As Boolean = CBool(winProps.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(winProps.Q118_ColorFinish_InteriorFiberglassSlabPainting)


        Dim bConditionMap_88 As Boolean = bConditionMap_87 AndAlso CBool(winProps.QV42_ColorFinish_PaintAnswer = "Interior")

        If (bConditionMap_88) Then
            GeneratePriceMods_PB1_R74114(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Both-sides answers also require the paint question to be visible, so a hidden question
        ' holding a stale answer dispatches nothing.
        Dim bConditionMap_89 As Boolean = CBool(winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q42_ColorFinish_Paint)

        If (bConditionMap_89) Then
            GeneratePriceMods_PB1_R74117(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        Dim bConditionMap_90 As Boolean = CBool(winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q42_ColorFinish_Paint)

        If (bConditionMap_90) Then
            GeneratePriceMods_PB1_R74121(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' The dispatcher calls this only after confirming exterior painting, so its condition is fixed
    ''' True and it always writes the one-color price.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74111(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fRes As Single
        Dim sPrPC1 As String = ""
        Dim sPrPC2 As String = ""
        Dim sPrPC3 As String = ""

        Dim bConditionMap_91 As Boolean = True

        If (bConditionMap_91) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            ' Same modifier name and price shape as the one-sided blocks above, but with a rule
            ' number of its own for the history entry.
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74112, fPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Interior counterpart of the method above: called once interior painting is confirmed, its
    ''' fixed True condition always writes the one-color price.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R74114(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fRes As Single
        Dim sPrPC1 As String = ""
        Dim sPrPC2 As String = ""
        Dim sPrPC3 As String = ""

        Dim bConditionMap_92 As Boolean = True

        If (bConditionMap_92) Then
            sPrPC1 = CStr(winProps.iPType)

            sPrPC2 = String.Empty

            sPrPC3 = "Paint - One Color (New)"

            fRes = DataAccess.LookupPricingAttr(sPrPC3, "0", sPrPC1, sPrPC2, m_iPriceBookID)
            fPrice = fRes

            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes))
            ' Records its own rule number, so history shows whether the interior or the exterior
            ' path produced the one-color price.
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", CSng(fRes), iUnit, -1, -1, -1, "=", 74113, fPrice, False)

        End If

    End Sub

End Class
