' Prices mortise lock hardware for one window. It compares the lock color answer on winProps with
' fixed lists of color texts and writes a flat amount under a named price modifier in winPMC. Each
' write is followed by an AddPricingHistory entry with the same name and amount. The four color
' lists are disjoint, so at most one list-based block fires per method. R81878 routes on the
' keyed-option answer to R81879 or R81881, and R81871 calls R90605 for some series. R90605 adds a
' client-group test whose result is cached on winProps, and all methods share the same five
' parameters.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "JIT for NOT controllable Windows Options Related to this Price model"

    ''' <summary>
    ''' Writes the no-keylock mortise amount for the color group the answer belongs to: 201 for
    ''' plain and Euro colors, 270 for Contemporary, 402 for metallic and 505 for Contemporary
    ''' metallic. An answer in none of the lists makes this method write nothing.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81869(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' dPriceModExtra always ends equal to dSum and is passed to AddPricingHistory as its own
        ' argument.
        Dim dPriceModExtra As Single
        Dim dSum As Single

        ' The = comparisons need the answer to equal one listed text as written, so a color option
        ' missing from this list gets no amount from this block.
        If winProps.QV46_Hardware_LockColorAnswer = "White ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Cream Ext Cream Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Cream Ext Cream Int" Then

            ' dSum restarts at zero in every block, so amounts never accumulate across blocks;
            ' e.g. "Euro Black Ext Black Int" gives 0 + 201 = 201.
            dSum = 0
            dSum += 201
            dPriceModExtra = dSum

            ' The history call right after records the same name and amount, so keep the two in
            ' step when editing either.
            winPMC.SetPriceModValue("Mortise No Keylock", dSum)
            ' The three -1 values, "=" and False are the same in every history call in this file;
            ' the name, the amounts and the integer argument differ per block.
            AddPricingHistory("Mortise No Keylock", dSum, iUnit, -1, -1, -1, "=", 81852, dPriceModExtra, False)


        End If

        ' No Contemporary text is in the first list, so this block and the first never both fire;
        ' e.g. "Contemporary Cream Ext Cream Int" writes 270.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Cream Ext Cream Int" Then

            dSum = 0
            dSum += 270
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Mortise No Keylock", dSum)
            AddPricingHistory("Contemporary Mortise No Keylock", dSum, iUnit, -1, -1, -1, "=", 81870, dPriceModExtra, False)


        End If

        ' Metallic finishes, including their Euro variants, write 402; each listed spelling
        ' matches only itself.
        If winProps.QV46_Hardware_LockColorAnswer = "Brass" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brushed Chrome" OrElse winProps.QV46_Hardware_LockColorAnswer = "Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Satin Nickel" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Satin Nickle" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brass Plated" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brushed Chrome" Then

            dSum = 0
            dSum += 402
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Metallic Mortise No keylock", dSum)
            AddPricingHistory("Metallic Mortise No keylock", dSum, iUnit, -1, -1, -1, "=", 82016, dPriceModExtra, False)


        End If

        ' Only two answers reach this block, each writing 505 under the Contemporary metallic NK
        ' name.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Satin Nickle" Then

            dSum = 0
            dSum += 505
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Metallic Mortise NK", dSum)
            AddPricingHistory("Contemporary Metallic Mortise NK", dSum, iUnit, -1, -1, -1, "=", 82019, dPriceModExtra, False)


        End If

    End Sub

    ''' <summary>
    ''' Keylock counterpart of R81869 with amounts 274, 343, 475 and 578 by color group, plus a call
    ''' into R90605 between the first and second blocks.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81871(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dPriceModExtra As Single
        Dim dSum As Single

        ' Same ten-text list as R81869's first block; a match writes 274 under "Mortise With
        ' Keylock".
        If winProps.QV46_Hardware_LockColorAnswer = "White ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Cream Ext Cream Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Cream Ext Cream Int" Then

            dSum = 0
            dSum += 274
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Mortise With Keylock", dSum)
            AddPricingHistory("Mortise With Keylock", dSum, iUnit, -1, -1, -1, "=", 82023, dPriceModExtra, False)


        End If

        ' Series 22 and 4 skip R90605; any other iSeriesID runs it, e.g. 7 runs it and 4 does not.
        If winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 4 Then

            ' Runs after the 274 write above, so for a matching Euro color and client group R90605
            ' writes "Mortise With Keylock" a second time with 74; which value counts depends on
            ' how SetPriceModValue treats a repeated name.
            Call GeneratePriceMods_PB7_R90605(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The Contemporary list writes 343; R90605 never matches these texts, so only this block
        ' touches the Contemporary keylock name.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Cream Ext Cream Int" Then

            dSum = 0
            dSum += 343
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Mortise With Keylock", dSum)
            AddPricingHistory("Contemporary Mortise With Keylock", dSum, iUnit, -1, -1, -1, "=", 82022, dPriceModExtra, False)


        End If

        ' Metallic finishes write 475.
        If winProps.QV46_Hardware_LockColorAnswer = "Brass" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brushed Chrome" OrElse winProps.QV46_Hardware_LockColorAnswer = "Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Satin Nickel" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Satin Nickle" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brass Plated" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brushed Chrome" Then

            dSum = 0
            dSum += 475
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Metallic Mortise With keylock", dSum)
            AddPricingHistory("Metallic Mortise With keylock", dSum, iUnit, -1, -1, -1, "=", 82021, dPriceModExtra, False)


        End If

        ' The two Contemporary metallic answers write 578, completing one keylock amount per color
        ' group.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Satin Nickle" Then

            dSum = 0
            dSum += 578
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Metallic Mortise WK", dSum)
            AddPricingHistory("Contemporary Metallic Mortise WK", dSum, iUnit, -1, -1, -1, "=", 82020, dPriceModExtra, False)


        End If

    End Sub

    ''' <summary>
    ''' Writes 74 under "Mortise With Keylock" only when the color is one of five Euro texts and the
    ''' IsClientGroupN1285 custom condition is True; the chain of checks below amounts to that
    ''' conjunction.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R90605(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dPriceModExtra As Single
        Dim dSum As Single
        ' bCondition carries the result from check to check; each later check runs only while it
        ' is still False.
        Dim bCondition As Boolean

        ' A color match alone is not enough, because bCondition is then replaced by the
        ' client-group result.
        bCondition = winProps.QV46_Hardware_LockColorAnswer = "Euro White Ext White Int"
        If bCondition Then
            ' CFNotSet_IsClientGroupN1285 guards a cache on winProps: CustomCondition is called
            ' the first time a matching color needs it, then the flag is cleared so later calls
            ' reuse CF_IsClientGroupN1285 while the flag stays False.
            If winProps.CFNotSet_IsClientGroupN1285 Then
                ' The parameter carries winPMC and m_iPriceBookID, but once cached the answer is
                ' not re-evaluated, even if a later call passes a different winPMC.
                winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupN1285 = False
            End If
            ' If the color matched but the condition is False, the remaining checks still run, but
            ' none of their texts equals this answer, so the method writes nothing.
            bCondition = winProps.CF_IsClientGroupN1285
        End If

        ' The next four blocks repeat the pattern for the other Euro colors; only one can match a
        ' given answer, so CustomCondition is evaluated at most once per call.
        If Not bCondition Then
            bCondition = winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext White Int"
            If bCondition Then
                If winProps.CFNotSet_IsClientGroupN1285 Then
                    winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientGroupN1285 = False
                End If
                bCondition = winProps.CF_IsClientGroupN1285
            End If
        End If

        If Not bCondition Then
            bCondition = winProps.QV46_Hardware_LockColorAnswer = "Euro Brown Ext White Int"
            If bCondition Then
                If winProps.CFNotSet_IsClientGroupN1285 Then
                    winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientGroupN1285 = False
                End If
                bCondition = winProps.CF_IsClientGroupN1285
            End If
        End If

        If Not bCondition Then
            bCondition = winProps.QV46_Hardware_LockColorAnswer = "Euro Cream Ext Cream Int"
            If bCondition Then
                If winProps.CFNotSet_IsClientGroupN1285 Then
                    winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientGroupN1285 = False
                End If
                bCondition = winProps.CF_IsClientGroupN1285
            End If
        End If

        If Not bCondition Then
            bCondition = winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext Black Int"
            If bCondition Then
                If winProps.CFNotSet_IsClientGroupN1285 Then
                    winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientGroupN1285 = False
                End If
                bCondition = winProps.CF_IsClientGroupN1285
            End If
        End If

        ' Example: "Euro Brown Ext White Int" with the condition True writes 74, while "White ext
        ' White Int" never sets bCondition, whatever the client group.
        If bCondition Then

            dSum = 0
            dSum += 74
            dPriceModExtra = dSum

            ' R81871 and R81881 write this same modifier name; 74 also equals R81881's plain-color
            ' keylock amount.
            winPMC.SetPriceModValue("Mortise With Keylock", dSum)
            AddPricingHistory("Mortise With Keylock", dSum, iUnit, -1, -1, -1, "=", 83412, dPriceModExtra, False)


        End If

    End Sub

    ''' <summary>
    ''' The No Key Lock answer goes to R81879 and the With Keylock answer to R81881, each only while
    ''' Q20_Hardware_KeyedOption is visible. The two texts differ, so at most one branch runs, and
    ''' any other answer or a hidden question writes nothing.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81878(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'If Answer Is No keylock 
        If winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption) Then

            Call GeneratePriceMods_PB7_R81879(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'If Answer Is With keylock
        If winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption) Then

            Call GeneratePriceMods_PB7_R81881(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' No-keylock pricing reached from R81878: it always sets "Mortise No Keylock" to 0, then may
    ''' write 69, 201 or 304 under another name by color group.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81879(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dPriceModExtra As Single
        Dim dSum As Single

        ' If True makes this block unconditional, so every call writes and logs a zero "Mortise No
        ' Keylock" entry.
        If True Then

            dSum = 0
            dPriceModExtra = dSum

            ' Nothing is added to dSum here, so both the value and dPriceModExtra are 0.
            winPMC.SetPriceModValue("Mortise No Keylock", dSum)
            AddPricingHistory("Mortise No Keylock", dSum, iUnit, -1, -1, -1, "=", 81877, dPriceModExtra, False)


        End If

        ' Contemporary colors write 69 under their own name; the zero above is still written,
        ' since the two blocks set different names.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Cream Ext Cream Int" Then

            dSum = 0
            dSum += 69
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Mortise No Keylock", dSum)
            AddPricingHistory("Contemporary Mortise No Keylock", dSum, iUnit, -1, -1, -1, "=", 81882, dPriceModExtra, False)


        End If

        ' Metallic finishes write 201 here, the amount R81869 uses for plain colors.
        If winProps.QV46_Hardware_LockColorAnswer = "Brass" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brushed Chrome" OrElse winProps.QV46_Hardware_LockColorAnswer = "Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Satin Nickel" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Satin Nickle" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brass Plated" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brushed Chrome" Then

            dSum = 0
            dSum += 201
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Metallic Mortise No keylock", dSum)
            AddPricingHistory("Metallic Mortise No keylock", dSum, iUnit, -1, -1, -1, "=", 82024, dPriceModExtra, False)


        End If

        ' The two Contemporary metallic answers write 304.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Satin Nickle" Then

            dSum = 0
            dSum += 304
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Metallic Mortise NK", dSum)
            AddPricingHistory("Contemporary Metallic Mortise NK", dSum, iUnit, -1, -1, -1, "=", 82025, dPriceModExtra, False)


        End If

    End Sub

    ''' <summary>
    ''' Keylock pricing reached from R81878, with amounts 74, 142, 274 and 377 by color group, at
    ''' most one of which fires for a given answer. Unlike R81871, it never calls R90605.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81881(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dPriceModExtra As Single
        Dim dSum As Single

        ' Plain and Euro colors write 74, the same amount R90605 writes under this name.
        If winProps.QV46_Hardware_LockColorAnswer = "White ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Cream Ext Cream Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Cream Ext Cream Int" Then

            dSum = 0
            dSum += 74
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Mortise With Keylock", dSum)
            AddPricingHistory("Mortise With Keylock", dSum, iUnit, -1, -1, -1, "=", 81880, dPriceModExtra, False)


        End If

        ' Contemporary colors write 142, which is 343 minus 201 compared with R81871's
        ' Contemporary amount.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary White Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Cream Ext Cream Int" Then

            dSum = 0
            dSum += 142
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Mortise With Keylock", dSum)
            AddPricingHistory("Contemporary Mortise With Keylock", dSum, iUnit, -1, -1, -1, "=", 81883, dPriceModExtra, False)


        End If

        ' Metallic finishes write 274.
        If winProps.QV46_Hardware_LockColorAnswer = "Brass" OrElse winProps.QV46_Hardware_LockColorAnswer = "Brushed Chrome" OrElse winProps.QV46_Hardware_LockColorAnswer = "Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Satin Nickel" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Satin Nickle" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brass Plated" OrElse winProps.QV46_Hardware_LockColorAnswer = "Euro Brushed Chrome" Then

            dSum = 0
            dSum += 274
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Metallic Mortise With keylock", dSum)
            AddPricingHistory("Metallic Mortise With keylock", dSum, iUnit, -1, -1, -1, "=", 82027, dPriceModExtra, False)


        End If

        ' The two Contemporary metallic answers write 377.
        If winProps.QV46_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" OrElse winProps.QV46_Hardware_LockColorAnswer = "Contemporary Satin Nickle" Then

            dSum = 0
            dSum += 377
            dPriceModExtra = dSum

            winPMC.SetPriceModValue("Contemporary Metallic Mortise WK", dSum)
            AddPricingHistory("Contemporary Metallic Mortise WK", dSum, iUnit, -1, -1, -1, "=", 82026, dPriceModExtra, False)


        End If

    End Sub

    ''' <summary>
    ''' Writes 169 under "Mortise 2 Pt" on every call, reading nothing from winProps.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R81867(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dPriceModExtra As Single
        Dim dSum As Single

        ' If True makes this block run on every call.
        If True Then

            dSum = 0
            dSum += 169
            dPriceModExtra = dSum

            ' Like every write in this file, the amount is fixed, so the window's size and unit
            ' number do not change it; iUnit is passed only to the history entry.
            winPMC.SetPriceModValue("Mortise 2 Pt", dSum)
            AddPricingHistory("Mortise 2 Pt", dSum, iUnit, -1, -1, -1, "=", 81850, dPriceModExtra, False)


        End If

    End Sub

#End Region

End Class
