' Builds the "Sill Type Price" modifier in a shared price-mod store from a window's sill answers,
' with one method per pricing rule. Most rules read answers and visibility flags from the window
' properties, look up an amount by attribute name, product type, configuration and price book,
' then write the modifier back and log a pricing-history entry. The additive rules add their
' amount to whatever total is already stored, while the granite and handicapped rules overwrite
' it, so the order in which these methods are called decides the final value. The finish rule only
' dispatches to one of two finish-specific lookups.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Contributes nothing to the modifier: the starting amount is zero, so the stored total is
    ''' read and written back unchanged, and only a history entry is produced. For example, with
    ''' 12.5 already stored, 12.5 is written back and logged with 0 as the amount before
    ''' accumulation.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80829(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        If True Then 'True means always price
            'Add Decimal component from "Sill Type" column 
            'Sill Type (Clear Annodized)
            dSillTypePrice = 0 'default to zero if not found
            ' The pre-accumulation amount is kept so the history entry can show this rule's own
            ' contribution separately from the running total it produces.
            dSillTypePrice_Orig = dSillTypePrice
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            ' The -1 values and NotSpecified are identical on every history call in this class, so
            ' entries differ only by name, resulting total, operator, the numeric identifier and
            ' the original amount; "+" marks an additive entry.
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80822, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Unconditionally adds the "Sill Type - Base Regular (C-B)" amount for the window's base
    ''' product type and configuration to the running modifier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80831(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        If True Then 'True means always price
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Type - Base Regular (C-B)"
            ' The "0" argument is the same on every lookup here; product type goes in the product
            ' slot and configuration in the config slot, which the granite rule arranges
            ' differently.
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            ' The sum is held in Single; for example 10 already stored plus 4.25 looked up writes
            ' 14.25 back to the store.
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80830, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Dispatches on the sill-finish answer, but only while the sill-finish question is visible; a
    ''' hidden question or any other answer adds nothing. The two answers differ, so at most one of
    ''' the two lookup rules runs per call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80833(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        If (winProps.QV95_Frame_SillFinishAnswer = "Clear Annodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish)) Then
            Call GeneratePriceMods_PB8_R80834(wrapProps, wsProps, winProps, gaProps)
        End If
        If (winProps.QV95_Frame_SillFinishAnswer = "Black Anodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish)) Then
            Call GeneratePriceMods_PB8_R80836(wrapProps, wsProps, winProps, gaProps)
        End If
    End Sub
    ''' <summary>
    ''' Called by the finish dispatcher for the clear finish; adds the "Sill Type - Base Regular
    ''' (A)" amount on top of the stored modifier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80834(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        If True Then 'True means always price
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Type - Base Regular (A)"
            ' Unlike the base rule, the attribute name here is the "(A)" variant, so the clear
            ' finish is priced from a different row than the unconditional base amount.
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80832, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Called by the finish dispatcher for the black finish; adds the "Sill Type - Base Regular w
    ''' Horn (C-B)" amount on top of the stored modifier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80836(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        If True Then 'True means always price
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Type - Base Regular w Horn (C-B)"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            ' Logged with "+" because the stored value is the previous total plus this lookup, not
            ' the lookup alone.
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80835, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Adds a clear sill-extension amount chosen by the sill-depth answer: shorter extensions use
    ''' the "0-2" attribute and longer ones the "2plus" attribute. The two answer lists share no
    ''' entry, so one call adds at most one amount, and an unlisted answer leaves the modifier
    ''' untouched. No finish answer is checked here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80839(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        ' Only the 5 13/16 option also requires the sill-depth question to be visible; every other
        ' listed answer is priced whether or not that question is shown.
        If winProps.QV96_Frame_SillDepthAnswer = "6 1/16"" (w/ 1 1/2 Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "6 9/16"" (w/ 2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "7"" (w/ 1 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "7 1/2"" (w/ 2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 1 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 9/16"" (w/ 2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 3/4"" (w/ 1 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 1/4"" (w/ 2"" Extended Sill)" OrElse _
                (winProps.QV96_Frame_SillDepthAnswer = "5 13/16"" (w/ 1 1/4"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth)) Then
            'Add Decimal component from "Sill Type" column 
            'Sill Depth (0-2) Clear
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Extensions 0-2 Clear"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            ' Adds to whatever total is already stored, so any base or finish amount added earlier
            ' is kept and this extension sits on top of it.
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80837, dSillTypePrice_Orig, False)
        End If
        ' Answers with 2 1/2" or 4" extensions land here; for example "8"" (w/ 2 1/2"" Extended
        ' Sill)" fails every test in the first block and adds the "Sill Extensions 2plus Clear"
        ' amount instead.
        If winProps.QV96_Frame_SillDepthAnswer = "7 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 9/16"" (w/ 4"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 1/2"" (w/ 4"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "10 9/16"" (w/ 4"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 3/4"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "11 1/4"" (w/ 4"" Extended Sill)" Then
            'Add Decimal component from "Sill Type" column 
            'Sill Depth (2+) Clear
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Extensions 2plus Clear"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80840, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same answer lists and the same short/long split as the clear-extension rule, but
    ''' looks up the black "0-2" and "2plus" attributes. No finish answer is checked here, so
    ''' nothing in this method chooses between this and the clear-extension rule.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R80842(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        ' As in the clear rule, only the 5 13/16 answer depends on the sill-depth question being
        ' visible.
        If winProps.QV96_Frame_SillDepthAnswer = "6 1/16"" (w/ 1 1/2 Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "6 9/16"" (w/ 2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "7"" (w/ 1 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "7 1/2"" (w/ 2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 1 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 9/16"" (w/ 2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 3/4"" (w/ 1 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 1/4"" (w/ 2"" Extended Sill)" OrElse _
                (winProps.QV96_Frame_SillDepthAnswer = "5 13/16"" (w/ 1 1/4"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth)) Then
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Extensions 0-2 Black"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            ' Additive: the looked-up black amount is added to the running total rather than
            ' replacing it.
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80841, dSillTypePrice_Orig, False)
        End If
        ' Disjoint from the first list, so a single answer triggers at most one of the two black
        ' lookups.
        If winProps.QV96_Frame_SillDepthAnswer = "7 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8 9/16"" (w/ 4"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "8"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 1/2"" (w/ 4"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "10 9/16"" (w/ 4"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "9 3/4"" (w/ 2 1/2"" Extended Sill)" OrElse _
                winProps.QV96_Frame_SillDepthAnswer = "11 1/4"" (w/ 4"" Extended Sill)" Then
            'Add Decimal component from "Sill Type" column 
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill Extensions 2plus Black"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            dSillTypePrice = dSillTypePrice + m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "+", 80843, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Replaces, rather than adds to, the modifier with the granite amount when the sill-type
    ''' answer is the granite option; anything accumulated earlier is discarded, and additive rules
    ''' run afterwards add on top of it. Visibility of the sill-type question is not checked.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74840(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        If winProps.QV94_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" Then
            ' The lookup key is built differently from the other rules: the answer text and
            ' configuration joined by "||" go in the product slot and the base product type goes
            ' in the config slot. For example, configuration 3 gives Granite (7 1/4" only)||3.
            sProductID = winProps.QV94_Frame_SillTypeAnswer & "||" & winProps.iPConf
            sPConfig = winProps.iBasePType
            sSystemTypePrice = "Sill Type - Granite"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            ' No GetPriceModValue call here, so the stored value is exactly the looked-up amount,
            ' and the history entry is marked "=".
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 71189, dSillTypePrice_Orig, False)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the modifier with a commercial sill amount when the sill type is the handicapped
    ''' option and both the sill-type and handicapped-depth questions are visible. AndAlso binds
    ''' tighter than OrElse, so each pair of condition lines is one clause needing the handicapped
    ''' answer, its visibility, one depth answer and the depth question's visibility.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R72308(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim dSillTypePrice As Single
        Dim dSillTypePrice_Orig As Single
        Dim sProductID As String = ""
        Dim sPConfig As String = ""
        Dim sSystemTypePrice As String = ""
        'Get the Sill Type Price line item that changes according to selected answer
        If (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "5"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) OrElse _
                (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "7"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) OrElse _
                (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "8"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) OrElse _
                (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "9"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) Then
            ' Reached for depths 5, 7, 8 or 9; for example handicapped with "7"" Handicapped
            ' Sill", both visible, prices from "Sill - Commercial 5-9". An unlisted depth or a
            ' hidden question matches neither block and leaves the modifier as it was.
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill - Commercial 5-9"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            ' Overwrites the stored total, so earlier additive amounts are dropped and the history
            ' entry records the replacement with "=".
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 71190, dSillTypePrice_Orig, False)
        End If
        ' Depths 10, 11 and 12 use the "10-12" attribute; the depth lists of the two blocks do not
        ' overlap, so at most one overwrite happens per call.
        If (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "10"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) OrElse _
                (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "11"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) OrElse _
                (winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType)) AndAlso _
                winProps.QV98_Frame_HandicappedSillDepthAnswer = "12"" Handicapped Sill" AndAlso IsVisible(winProps.Q98_Frame_HandicappedSillDepth) Then
            sProductID = winProps.iBasePType
            sPConfig = winProps.iPConf
            sSystemTypePrice = "Sill - Commercial 10-12"
            dSillTypePrice = Me.DataAccess.LookupPricingAttr(sSystemTypePrice, "0", sProductID, sPConfig, m_iPriceBookID) 'Lookup the price from the PriceRef/PriceAttr tables
            dSillTypePrice_Orig = dSillTypePrice
            ' As in the first block, this sets the total outright; the previous value is neither
            ' read nor logged.
            Call m_CommonPriceMods.SetPriceModValue("Sill Type Price", dSillTypePrice)
            Call AddPricingHistory("Sill Type Price", dSillTypePrice, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 72307, dSillTypePrice_Orig, False)
        End If
    End Sub
End Class
