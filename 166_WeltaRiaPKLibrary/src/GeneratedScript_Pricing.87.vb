' Sets the "Interior Frame Extension" price modifier on a unit's PriceModContainer. It picks a
' dimension pricing table from the window's question answers and looks up the unit width in it.
' Each method tests an answer string together with IsVisible on the matching question. Only when
' both hold does it read ContainingUnit.Width, pass it to DataAccess.LookupPricingDim with the
' table name and m_iPriceBookID, store the result with SetPriceModValue and log it with
' AddPricingHistory. GeneratePriceMods_PB7_R90688 hands 3-sided and 4-sided answers to
' GeneratePriceMods_PB7_R90689 and GeneratePriceMods_PB7_R90690, which choose a table from the
' width answer alone. When no branch matches, neither the container nor the history is changed.
Imports WeltaRia.Data
Imports System.Runtime.InteropServices

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Prices the extension from the Wood tables using only the application method answer; the
    ''' material question is not consulted here. The two If blocks are separate rather than ElseIf,
    ''' but they test the same answer against different literals, so at most one runs per call. For
    ''' any other answer, or when the question is hidden, the container keeps whatever value it had.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90687(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dValue As Single
        Dim dOldPrice As Single
        ' The answer must equal "Applied 3 Sides" and the question must also be visible, so an
        ' answer left on a hidden question prices nothing.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            ' Width is the only dimension read. It is loaded into dValue first and then replaced
            ' by the lookup result, so dValue holds a width on one line and a price on the next.
            dValue = winPMC.ContainingUnit.Width
            ' The arguments are the table name, "0", the width, 0, an omitted optional argument
            ' and the price book. For a unit 36 wide, 36 is passed as the dimension, and whatever
            ' Single the call returns becomes the modifier.
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 Wood 3 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            ' dOldPrice is copied after the lookup, so the history entry receives the same figure
            ' as both the new value and the old price.
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            ' Records an "=" step with a numeric id. Every branch in this file passes a different
            ' id, which keeps entries from different tables distinguishable in the history.
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63536, dOldPrice)
        End If
        ' Same steps as the block above, using the 4-sided Wood table and its own history id. The
        ' answer cannot equal both literals, so this block never overwrites the 3-sided result in
        ' the same call.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 or 9 1-2 Wood 4 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63538, dOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the application method and passes every argument through unchanged. Applied or
    ''' Loose 3 Sides goes to GeneratePriceMods_PB7_R90689, and Applied or Loose 4 Sides goes to
    ''' GeneratePriceMods_PB7_R90690. It writes nothing itself, so any other answer, or a hidden
    ''' question, leaves the container untouched.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90688(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso binds tighter than OrElse in Visual Basic, so this reads as (Applied 3 Sides and
        ' visible) or (Loose 3 Sides and visible). That grouping is why the visibility test
        ' appears in each half.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) _
        OrElse winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            'Interior Frame Extension 02 run the scripts for answer = Applied 3 Sides
            GeneratePriceMods_PB7_R90689(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This test and the one above compare the same answer, so only one of the two callees can
        ' run per call.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) _
        OrElse winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            'Interior Frame Extension 06 run the scripts for answer = Applied 4 Sides
            GeneratePriceMods_PB7_R90690(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Picks a 3-sided PVC table from the extension width answer alone. It does not re-check the
    ''' application method, so it relies on GeneratePriceMods_PB7_R90688 having already matched a
    ''' 3-sided answer.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90689(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dValue As Single
        Dim dOldPrice As Single
        ' The doubled quote is the Visual Basic escape, so the answer text must read 9 1/2"
        ' Extended to Interior with a single inch mark.
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" _
           AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 9 1-2 PVC 3 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63535, dOldPrice)
        End If
        ' Tested independently of the 9 1/2 branch. The two literals differ, so each call produces
        ' at most one lookup and one history entry.
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" _
           AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 PVC 3 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 88393, dOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' The 4-sided counterpart of GeneratePriceMods_PB7_R90689, reached for Applied or Loose 4
    ''' Sides. Its branches run in the opposite order, 8 1/2 first, which does not change the result
    ''' because at most one can match.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90690(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dOldPrice As Single
        Dim dValue As Single
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" _
           AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 8 1-2 PVC 4 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63537, dOldPrice)
        End If
        ' A width answer other than these two literals, or a hidden width question, leaves the
        ' modifier unset even though the dispatcher already matched a 4-sided answer.
        If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" _
           AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 9 1-2 PVC 4 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 88394, dOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Chooses among four 10 or 10 1-4 tables by pairing the application method (3 or 4 sides) with
    ''' the interior material (PVC Capped Inside or Wood Inside). Both questions must be visible.
    ''' Combinations outside these four, such as any Loose answer, set nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65134(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dValue As Single
        Dim dOldPrice As Single
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            ' The material test runs only after the method test passes, so the material answer is
            ' ignored when the application method does not match.
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 PVC 3 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 65133, dOldPrice)
            End If
        End If

        ' The method test is repeated for each material instead of being shared. Editing the
        ' 3-sided condition therefore means editing both blocks that contain it.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 Wood 3 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 65132, dOldPrice)
            End If
        End If

        ' Example: Applied 4 Sides with PVC Capped Inside fails the outer test of the first two
        ' blocks and takes this one. It then fails the inner test of the last block, giving one
        ' lookup in the 4-sided PVC table.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 PVC 4 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 65131, dOldPrice)
            End If
        End If

        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 10 or 10 1-4 Wood 4 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 65130, dOldPrice)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Makes the same four-way choice as GeneratePriceMods_PB7_R65134, but against the 3-4 to 2
    ''' tables. Here the Wood table names are written as WOOD in capitals, unlike the other methods
    ''' in this file.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63054(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dValue As Single
        Dim dOldPrice As Single
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 PVC 3 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63539, dOldPrice)
            End If
        End If

        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 WOOD 3 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63540, dOldPrice)
            End If
        End If

        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 PVC 4 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63541, dOldPrice)
            End If
        End If

        ' Last combination: Applied 4 Sides with Wood Inside. If the material has some other
        ' answer, none of the four inner tests match and the container is left as it was.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" _
               AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
                dValue = winPMC.ContainingUnit.Width
                dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 3-4 to 2 WOOD 4 Sides", "0", _
                                                        dValue, _
                                                                0, , _
                                                                m_iPriceBookID)
                dOldPrice = dValue
                winPMC.SetPriceModValue("Interior Frame Extension", dValue)
                Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63542, dOldPrice)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses one 2 to 12 table per side count, chosen by the application method alone. There is no
    ''' material or width-answer test, so the material answer has no effect on which table is used.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63055(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dValue As Single
        Dim dOldPrice As Single
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 2 to 12 3 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63543, dOldPrice)
        End If
        ' Applied 4 Sides selects the 4-sided table and history id 63544. Loose answers match
        ' neither block here, so they set nothing.
        If winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" _
           AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) Then
            dValue = winPMC.ContainingUnit.Width
            dValue = Me.DataAccess.LookupPricingDim("Slider 2Plus2 Int Ext 2 to 12 4 Sides", "0", _
                                                    dValue, _
                                                            0, , _
                                                            m_iPriceBookID)
            dOldPrice = dValue
            winPMC.SetPriceModValue("Interior Frame Extension", dValue)
            ' The history call comes after SetPriceModValue, so the logged value equals the one
            ' now stored in the container.
            Me.AddPricingHistory("Interior Frame Extension", dValue, iUnit, , , , "=", 63544, dOldPrice)
        End If
    End Sub

End Class
