' Sets a window's "Base Price" price mod by walking a tree of nested range tests. R64969 splits on
' frame width into four bands, and each band method splits on frame height. The height threshold
' depends on whether the sill is all PVC. Each leaf method then picks one of two fixed amounts
' from the base jamb depth answer and records it through AddPricingHistory. The all-PVC sill
' result is computed lazily through CustomCondition and cached on winProps with its NotSet flag,
' so every band method sees the same answer for that window. Inputs outside every band, failing a
' visibility check, or carrying an unlisted jamb depth answer leave the price mod untouched.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    
    ''' <summary>
    ''' R79901 is a leaf of the same shape as the height leaves below. It sets Base Price to 13514
    ''' for the "5 3/8" and "5 1/2" jamb depths and 13688 for "6 5/8" and "7 1/4"; any other answer
    ''' writes nothing.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79901(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        ' cout holds the amount being built; cold is copied from it just before the history call,
        ' so both figures passed to AddPricingHistory are identical.
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            ' Each Case label is compared with the whole answer text, including the inch mark
            ' written as a doubled quote, so an answer lacking the mark or spelled differently
            ' matches neither case.
            Case "5 3/8""", "5 1/2"""
                ' Resetting to zero makes the sum equal the constant alone, e.g. 0 + 13514 =
                ' 13514.
                cout = 0
                
                
                cout += 13514
                cold = cout
                ' The price mod is written before the history entry, so the history records the
                ' value actually stored.
                winPMC.SetPriceModValue("Base Price", cout)
                ' The integer after "=" differs per branch within this file (74976 here, 74977
                ' below), so each history entry can be told apart by branch.
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74976, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 13688
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74977, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Width dispatcher. Each nested pair forms a band closed at the top and open at the bottom:
    ''' (0, 90.125], (90.125, 106.625], (106.625, 126.125] and (126.125, 142.5]. Because the bands
    ''' do not overlap, at most one band method runs per call. For example, width 100 goes only to
    ''' R64973, and width exactly 90.125 goes to R64970. Widths of 0 or below, widths above 142.5,
    ''' or a non-visible width field run nothing.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64969(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        ' The outer test checks the upper bound and the inner test the lower bound; visibility is
        ' repeated in both, so hiding the width field blocks every band.
        If (winProps.DV5_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            
            If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
                
                GeneratePriceMods_PB7_R64970(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Second band: widths above 90.125 up to and including 106.625.
        If (winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            
            If (winProps.DV5_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
                
                GeneratePriceMods_PB7_R64973(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Third band: widths above 106.625 up to and including 126.125.
        If (winProps.DV5_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            
            If (winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
                
                GeneratePriceMods_PB7_R64976(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Fourth band: widths above 126.125 up to and including 142.5; nothing wider is priced
        ' here.
        If (winProps.DV5_FrameWidthValue <= 142.5 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            
            If (winProps.DV5_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
                
                GeneratePriceMods_PB7_R64979(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If
    End Sub
    
    ''' <summary>
    ''' Height split for the narrowest width band. Non-PVC sills switch from R79903 to R79904 above
    ''' 81.1875, while all-PVC sills switch above 81.5. For a visible height, exactly one of the
    ''' four blocks calls a leaf.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64970(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        ' First block: a height at or below 81.1875 with a sill that is not all PVC goes to the
        ' lower-height leaf.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            ' CustomCondition runs only while the NotSet flag is True. Its result is then stored
            ' on winProps and reused by every later block and band method for this window. The
            ' cache is consulted only after a block's height test passes, so the first block whose
            ' height test succeeds triggers the evaluation.
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79903(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Second block: all-PVC sills use the higher 81.5 limit. For example, at height 81.3 an
        ' all-PVC sill reaches R79903 here, while a non-PVC sill fails block one and falls to
        ' block three.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79903(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Third block is the exact complement of the first: non-PVC sills taller than 81.1875 go
        ' to the higher-height leaf.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79904(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Fourth block complements the second: all-PVC sills taller than 81.5. The four blocks
        ' together cover every visible height with one leaf call.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79904(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If
    End Sub
    
    ''' <summary>
    ''' Leaf for the narrowest band and lower height: 6306 for the two shallower jamb depths, 6441
    ''' for the two deeper ones, nothing otherwise.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79903(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                ' The sum is just the constant, since cout was zeroed on the line above.
                cout += 6306
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64957, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                ' Deeper-jamb amount for this leaf; 6441 - 6306 = 135 above the shallower one.
                cout += 6441
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64953, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Leaf for the narrowest band and higher height: 9477 or 9611 depending on jamb depth.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79904(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                cout += 9477
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                ' 74978 and 74979 mark the two branches of this leaf in the history.
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74978, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 9611
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74979, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Height split for the second width band, with the same thresholds and PVC caching as R64970.
    ''' It routes to R79905 for the lower height and R79906 for the higher.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64973(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            ' Because R64969 runs only one band per call, within a single pass this band evaluates
            ' the condition unless winProps arrived with the NotSet flag already cleared.
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79905(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' All-PVC sills up to 81.5 also take the lower-height leaf in this band.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79905(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Non-PVC sills above 81.1875 take the higher-height leaf.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79906(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' All-PVC sills above 81.5 take the higher-height leaf.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79906(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If
    End Sub
    
    ''' <summary>
    ''' Leaf for the second band and lower height: 6777 or 6924 by jamb depth.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79905(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                cout += 6777
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                ' 64958 marks the shallower branch and 64964 the deeper one.
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64958, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 6924
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64964, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Leaf for the second band and higher height: 10599 or 10746 by jamb depth.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79906(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                ' Worked value: 0 + 10599 gives a stored Base Price of 10599.
                cout += 10599
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74980, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 10746
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74981, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Height split for the third width band, with the same thresholds and cached PVC test. It
    ''' routes to R79907 for the lower height and R79908 for the higher.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64976(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        ' Non-PVC sill at or below 81.1875 gives the lower-height leaf.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79907(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' All-PVC sill at or below 81.5 gives the lower-height leaf.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79907(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Non-PVC sill above 81.1875 gives the higher-height leaf.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79908(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' All-PVC sill above 81.5 gives the higher-height leaf.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79908(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If
    End Sub
    
    ''' <summary>
    ''' Leaf for the third band and lower height: 7835 or 7982 by jamb depth.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79907(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                ' Shallow-jamb amount; the deeper branch below adds 147 more.
                cout += 7835
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64977, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 7982
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64975, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Leaf for the third band and higher height: 12255 or 12402 by jamb depth.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79908(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                cout += 12255
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                ' 74982 and 74983 mark this leaf's two branches in the history.
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74982, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 12402
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 74983, cold, False)

        End Select         
    End Sub
    
    ''' <summary>
    ''' Height split for the widest band, up to 142.5. The lower height goes to R79909 and the
    ''' higher height to R79910, using the same thresholds and cached PVC test as the other bands.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64979(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        ' Non-PVC sill at or below 81.1875 gives R79909.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79909(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' All-PVC sill at or below 81.5 gives R79909. For example, height 81.4 with an all-PVC
        ' sill lands here.
        If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79909(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' Non-PVC sill above 81.1875 gives R79910. For example, height 81.4 without an all-PVC
        ' sill lands here.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (Not (winProps.CF_IsAllPVCSill)) Then
                
                GeneratePriceMods_PB7_R79910(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If

        ' All-PVC sill above 81.5 gives R79910.
        If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If            
            If (winProps.CF_IsAllPVCSill) Then
                
                GeneratePriceMods_PB7_R79910(wsProps, winProps, gaProps, winPMC, iUnit)
            End If            
        End If
    End Sub
    
    ''' <summary>
    ''' Leaf for the widest band and lower height: 8688 or 8862 by jamb depth. As with every leaf,
    ''' an unlisted answer leaves Base Price as it was.
    ''' </summary>
    <JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R79909(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
        
        Dim cout As Single = 0
        Dim cold As Single = 0
        
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer
            
            Case "5 3/8""", "5 1/2"""
                cout = 0
                
                
                ' The sum equals the constant alone because cout was just reset.
                cout += 8688
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                ' 64980 marks the shallower branch here and 64978 the deeper one.
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64980, cold, False)

            Case "6 5/8""", "7 1/4"""
                cout = 0
                
                
                cout += 8862
                cold = cout
                winPMC.SetPriceModValue("Base Price", cout)
                AddPricingHistory("Base Price", cout, iUnit, -1, -1, -1, "=", 64978, cold, False)

        End Select         
    End Sub
    
End Class
