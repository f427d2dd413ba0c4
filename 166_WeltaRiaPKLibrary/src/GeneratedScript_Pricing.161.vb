' Sets a window's "Base Price" price mod from its frame width band, frame height, sill test and
' jamb depth answer. GeneratePriceMods_PB7_R81960 picks one width band and calls that band's
' height router (R81974, R81975, R81976 or R81977), and R81970 follows the same height routing
' pattern. Each height router splits at 81.1875 when the sill condition is false and at 81.5 when
' it is true, then calls one of its two price methods. The price methods write a fixed value
' chosen by the jamb depth answer and log it through AddPricingHistory. The IsAllPVCSill result is
' cached on winProps through CF_IsAllPVCSill and the CFNotSet_IsAllPVCSill flag, so once the flag
' is False no router calls CustomCondition again for that window.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Routes a window to R82293 or R82307 by frame height and sill type. Two rule pairs run in
    ''' sequence, and within each pair the second rule is tried only when the first leaves
    ''' bCondition False. For a visible height exactly one target runs: R82293 when the height is
    ''' &lt;= 81.1875 without an all-PVC sill or &lt;= 81.5 with one, and R82307 otherwise. If the
    ''' height field is not visible, neither runs. Example: height 81.25 without the PVC sill fails
    ''' both low rules, so only R82307 runs.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81970(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        '1. [81966-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                ' Evaluates the custom IsAllPVCSill condition only on first need and stores the
                ' result on winProps. Setting the NotSet flag to False afterward makes every later
                ' check, here and in the sibling routers, reuse the stored value instead of
                ' calling CustomCondition again.
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82328-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82293(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '1. [82282-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82329-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82307(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Sets Base Price for the lower height band from the jamb depth answer. The two answer sets do
    ''' not overlap, so at most one branch runs. Any other answer, including an empty one, leaves
    ''' Base Price untouched by this method and logs nothing.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82293(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '1P. [81966-1]:
            Dim TempValue As Single
            ' TempValue starts at 0 and gains the constant, so TempValue and InitialValue both
            ' equal the constant (11745 here). A Single holds these whole numbers exactly.
            TempValue = 0
            TempValue += 11745
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            ' Logs the change under rule 81966 with the "=" operator. Every AddPricingHistory call
            ' in this class passes the three -1 arguments and False in the same way.
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 81966, InitialValue, False)
        End If
        ' The deeper jamb answers take the second constant, which is 174 above the shallower one
        ' in this method (11919 against 11745).
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '2P. [82328-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 11919
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82328, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' The higher height counterpart of R82293 uses the same jamb depth split with higher
    ''' constants, 13644 and 13818.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82307(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [82282-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 13644
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            ' The history entry carries rule 82282, matching the tag on the branch, so each logged
            ' price can be traced to its rule.
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82282, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82329-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 13818
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82329, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the width band for the frame width and hands off to that band's height router. Each
    ''' band excludes its lower bound and includes its upper bound, and the bands are contiguous, so
    ''' a visible width calls at most one router. For example, 90.125 goes to R81974, 90.2 goes to
    ''' R81975 and 142.5 goes to R81977. Widths at or below 0, widths above 142.5, or a hidden width
    ''' field price nothing here.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81960(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The lowest band requires a positive width, so a zero or negative width never reaches
        ' R81974.
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
        GeneratePriceMods_PB7_R81974(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV5_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
        GeneratePriceMods_PB7_R81975(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The bounds are written upper-first here, but the test is still 106.625 < width <=
        ' 126.125.
        If winProps.DV5_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
        GeneratePriceMods_PB7_R81976(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The top band ends at 142.5 inclusive, and wider frames get no Base Price from this
        ' method.
        If winProps.DV5_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 142.5 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
        GeneratePriceMods_PB7_R81977(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Height router for the narrowest width band (width up to 90.125). It uses the same rule
    ''' layout as R81970 but dispatches to R82294 for lower heights and R82308 for higher ones. If
    ''' an earlier router already filled the sill cache for this winProps, CustomCondition is not
    ''' called again.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81974(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        '1. [81958-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82330-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82294(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '1. [82287-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82331-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82308(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Base Price for narrow windows at lower heights is 9139 for the 5 3/8 and 5 1/2 inch jambs
    ''' and 9273 for the 6 5/8 and 7 1/4 inch jambs. An answer outside these four leaves Base Price
    ''' unset by this method.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82294(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [81958-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 9139
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 81958, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82330-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 9273
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82330, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Base Price for narrow windows at higher heights is 13598 for the shallower jambs and 13745
    ''' for the deeper ones.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82308(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [82287-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 13598
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82287, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82331-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 13745
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82331, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height router for widths above 90.125 up to 106.625, dispatching to R82295 or R82309.
    ''' Example: width 100 with height 82 and a sill that is not all-PVC fails the low pair, because
    ''' 82 &gt; 81.1875, and passes the first high rule. A 5 1/2 inch jamb then gives a Base Price
    ''' of 11356.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81975(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        '1. [81972-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82332-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82295(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '1. [82286-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82333-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            ' With an all-PVC sill, the height must exceed 81.5 before R82309 applies.
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82309(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower height prices for the middle width band are 9788 for the shallower jambs and 9935 for
    ''' the deeper ones, each logged under its own rule number.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82295(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [81972-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 9788
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 81972, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82332-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 9935
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82332, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Higher height prices for the middle width band are 11356 for the shallower jambs and 11503
    ''' for the deeper ones.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82309(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [82286-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 11356
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82286, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82333-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 11503
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82333, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height router for widths above 106.625 up to 126.125, dispatching to R82296 or R82310 with
    ''' the same 81.1875 and 81.5 split that depends on the sill. Example: height 81.5 with an
    ''' all-PVC sill passes the second low rule, because 81.5 &lt;= 81.5, and so gets the lower
    ''' height price.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81976(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        '1. [81973-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82334-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82296(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '1. [82288-1]: Same & Shelf Backers - A17 - Self-Storing
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        '2. [82335-1]: Same & Shelf Backers - A17 - Self-Storing
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
        GeneratePriceMods_PB7_R82310(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower height prices for this width band are 10898 for the shallower jambs and 11045 for the
    ''' deeper ones.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82296(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [81973-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 10898
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 81973, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82334-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 11045
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82334, InitialValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Higher height prices for this width band are 16878 for the shallower jambs and 17052 for the
    ''' deeper ones. These are the largest constants set by any price method in this class.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82310(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            '3P. [82288-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 16878
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            ' Rule 82288 is logged with InitialValue equal to TempValue, because no adjustment
            ' happens between the assignment and the log call.
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82288, InitialValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            '4P. [82335-1]:
            Dim TempValue As Single
            TempValue = 0
            TempValue += 17052
            Dim InitialValue As Single = TempValue
            winPMC.SetPriceModValue("Base Price", TempValue)
            AddPricingHistory("Base Price", TempValue, iUnit, -1, -1, -1, "=", 82335, InitialValue, False)
        End If
    End Sub

End Class
