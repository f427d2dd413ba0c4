' Prices a window unit's transom glass options and its frame trim by writing named price modifiers
' into the unit's PriceModContainer, logging a pricing-history entry for each value written. Each
' of the three glass methods sets its modifier to a fixed base amount, then sets it again from a
' price-book lookup keyed on the unit's width. The fourth method tests question answers, each
' counted only while its question is visible. It routes transom frame material to other rule
' methods and writes Brickmould, Nail Fin or Custom Glass Price amounts.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Sets "Pinhead Glass" twice, logging each write: first to the base amount 999998 (history id
    ''' 62663), then to the width lookup result (62657). The wsProps, winProps and gaProps
    ''' parameters are not read here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R62669(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The condition is constant, so the block always runs.
        If True Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 999998
            ' dAP holds a copy of the total, so the history call receives the same value in two of
            ' its arguments.
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Pinhead Glass", dPartTot)
            Me.AddPricingHistory("Pinhead Glass", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62663, dAP, False)
            ' The total is replaced here, not added to, so the lookup result carries nothing from
            ' the 999998 base amount.
            dPartTot = winPMC.ContainingUnit.Width
            ' The unit width is looked up in the named table of the price book held in
            ' m_iPriceBookID, and the returned price becomes the total.
            dPartTot = Me.DataAccess.LookupPricingDim("Transom Ellipse Glass - Pinhead", "0", dPartTot, 0, Nothing, m_iPriceBookID)
            dAP = dPartTot
            ' This uses the same modifier name as the earlier write, so the container's handling
            ' of a repeated name decides what remains.
            winPMC.SetPriceModValue("Pinhead Glass", dPartTot)
            Me.AddPricingHistory("Pinhead Glass", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62657, dAP, False)

        End If
    End Sub

    ''' <summary>
    ''' This follows the same two-step pattern for "Triple Thermo", using the Triple LowE table and
    ''' history ids 62732 and 62733.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R62734(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If True Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 999998
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Triple Thermo", dPartTot)
            Me.AddPricingHistory("Triple Thermo", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62732, dAP, False)
            dPartTot = winPMC.ContainingUnit.Width
            dPartTot = Me.DataAccess.LookupPricingDim("Transom Ellipse Glass - Triple LowE", "0", dPartTot, 0, Nothing, m_iPriceBookID)
            dAP = dPartTot
            winPMC.SetPriceModValue("Triple Thermo", dPartTot)
            Me.AddPricingHistory("Triple Thermo", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62733, dAP, False)

        End If
    End Sub

    ''' <summary>
    ''' This follows the same two-step pattern for "Sandblast Glass", using the Sandblast table and
    ''' history ids 62664 and 62658.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R62670(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If True Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 999998
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Sandblast Glass", dPartTot)
            Me.AddPricingHistory("Sandblast Glass", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62664, dAP, False)
            dPartTot = winPMC.ContainingUnit.Width
            dPartTot = Me.DataAccess.LookupPricingDim("Transom Ellipse Glass - Sandblast", "0", dPartTot, 0, Nothing, m_iPriceBookID)
            dAP = dPartTot
            winPMC.SetPriceModValue("Sandblast Glass", dPartTot)
            Me.AddPricingHistory("Sandblast Glass", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62658, dAP, False)

        End If
    End Sub

    ''' <summary>
    ''' The checks run in order and do not exclude one another. A later check that writes the same
    ''' modifier name follows an earlier write in the same call.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R62487(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' An answer holds one value, so at most one of the two material branches runs, and neither
        ' runs while the question is hidden.
        If winProps.QV52_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso IsVisible(winProps.Q52_Frame_TransomFrameMaterial) Then
            GeneratePriceMods_PB4_R62488(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV52_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q52_Frame_TransomFrameMaterial) Then
            GeneratePriceMods_PB4_R62489(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This matches any answered, visible trim choice other than "None" and "Nail Fin Only".
        ' The repeated IsVisible calls test the same question.
        If winProps.QV21_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) AndAlso _
           winProps.QV21_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) AndAlso _
           winProps.QV21_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 999998
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Brickmould", dPartTot)
            Me.AddPricingHistory("Brickmould", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62586, dAP, False)
        End If

        ' The doubled quote in the literal is one inch mark. Because this answer also passes the
        ' earlier check, Brickmould is written as 999998 first and then as 11.
        If winProps.QV21_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 11
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Brickmould", dPartTot)
            Me.AddPricingHistory("Brickmould", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62581, dAP, False)
        End If

        ' This answer also passes the earlier check, so Brickmould is written as 999998 and then
        ' as 25.
        If winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 25
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Brickmould", dPartTot)
            Me.AddPricingHistory("Brickmould", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62582, dAP, False)
        End If

        ' AndAlso binds tighter than OrElse, so each of the three answers is paired with its own
        ' visibility test. For example, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" passes the
        ' earlier check and this one, so Brickmould is written as 999998 and then as 34.
        If winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) OrElse _
           winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) OrElse _
           winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 34
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Brickmould", dPartTot)
            Me.AddPricingHistory("Brickmould", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62584, dAP, False)
        End If

        ' "Nail Fin Only" is excluded by the generic check, so it writes only the separate "Nail
        ' Fin" modifier, 15, and never Brickmould.
        If winProps.QV21_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 15
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Nail Fin", dPartTot)
            Me.AddPricingHistory("Nail Fin", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62585, dAP, False)
        End If

        ' This depends only on the door-panel glazing answer. Any one of the three listed answers,
        ' while visible, writes "Custom Glass Price" once as 999998.
        If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) OrElse _
           winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Chinchilla" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) OrElse _
           winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) Then
            'GET BASE PRICE AND SQUARE FOOTAGE/LINEAR FOOTAGE PRICE MOD VALUES
            Dim dPartTot As Single = 0

            '             0 ADD BASE PRICE 
            dPartTot += 999998
            Dim dAP As Single = dPartTot
            winPMC.SetPriceModValue("Custom Glass Price", dPartTot)
            Me.AddPricingHistory("Custom Glass Price", dPartTot, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62691, dAP, False)
        End If
    End Sub

End Class
