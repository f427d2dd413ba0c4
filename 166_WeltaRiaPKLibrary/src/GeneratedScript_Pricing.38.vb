' Chooses a price book number for the current window configuration and builds the price modifier
' lists used in pricing, as one part of the partial GeneratedScript_Pricing class derived from
' NonCS_Pricing. ChoosePriceBook_PB4 reads only the first window in m_Common.Windows and that
' window's parent windowset. It matches product type text case-insensitively, falls back on the
' windowset series, and returns 1, 4 or 7. SetupPriceRules_PB4 replaces the order-wide list in
' m_CommonPriceMods, then gives every container in m_lUnitPriceMods its own freshly built list.
' Both methods work on inherited state rather than parameters, so their results depend on what the
' windows collection and the unit container list hold when they run.
Imports ZALDETIA.BusLog
Imports ZALDETIA.DataLayer
Imports ZALDETIA.ExceptionHandler
Imports ZALDETIA.Exceptions
Imports ZALDETIA.LanguageDictionary
Imports ZALDETIA.Services
Imports PK1.DDLog
Imports WeltaRia.JITLayer

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Returns only 1, 4 or 7. The branches are tested in order and the first match wins, so a
    ''' product type containing both "Garden" and "Sliding" yields 1, not 7. Example: a first-window
    ''' type of "Sliding Patio" gives 7 from the second branch. A type with neither word, an empty
    ''' windowset base type and series 14 gives 4, while the same window with series 12 gives 7.
    ''' </summary>
    <JitInPKCachingAttribute() > _
    Public Function ChoosePriceBook_PB4() As Integer
        ' With no windows there is nothing to inspect, so book 4 is returned before Windows(0) is
        ' ever read.
        If m_Common.Windows.Count = 0 Then Return 4
        ' Both start as Nothing and are filled only when a window exists; after the early return
        ' above, that is the case whenever execution reaches here.
        Dim window As AWindow = Nothing
        Dim currentWindowset As AWindowset = Nothing
        ' Only the first window is considered, so any further windows in the collection have no
        ' effect on the chosen book.
        If m_Common.Windows.Count > 0 Then
            window = m_Common.Windows(0)
            currentWindowset = window.ParentWindowset
        End If
        ' The branches below read only sPType from the window helper and sWSBasePType and
        ' iWSSeries from the windowset helper.
        Dim wi As New WindowInfo_ChoosePB4(window)
        Dim wsi As New WindowSetInfo_ChoosePB4(currentWindowset)
        ' Each test calls String.IsNullOrEmpty before the substring search, so a missing or empty
        ' product type just fails that test instead of raising a null reference error. Matching is
        ' case-insensitive and by substring, so "entry door" and "Front Entry" both count.
        If ((Not String.IsNullOrEmpty(wi.sPType) AndAlso wi.sPType.IndexOf("Entry", StringComparison.InvariantCultureIgnoreCase) >= 0)) OrElse ((Not String.IsNullOrEmpty(wi.sPType) AndAlso wi.sPType.IndexOf("Swinging", StringComparison.InvariantCultureIgnoreCase) >= 0)) OrElse ((Not String.IsNullOrEmpty(wi.sPType) AndAlso wi.sPType.IndexOf("Garden", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
            Return 1
        ElseIf ((Not String.IsNullOrEmpty(wi.sPType) AndAlso wi.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)) OrElse ((Not String.IsNullOrEmpty(wsi.sWSBasePType) AndAlso wsi.sWSBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
            Return 7
        ElseIf wsi.iWSSeries <> 14 AndAlso wsi.iWSSeries <> 13 Then
            Return 7
        Else
            ' Series 13 or 14 with no matching product type ends here with book 4, the same value
            ' returned when there are no windows.
            Return 4
        End If
    End Function

    ''' <summary>
    ''' Each list is replaced by a new ScriptPriceModList rather than appended to, so calling this
    ''' again discards modifiers added earlier instead of duplicating them.
    ''' </summary>
    Public Sub SetupPriceRules_PB4()
        ' The constructor argument 3 equals the number of entries added right after it, and the
        ' order of the Add calls sets the order of entries in the list.
        m_CommonPriceMods.lPriceMods = New ScriptPriceModList(3)
        ' Order-wide entries follow the same argument pattern as most line item entries below:
        ' False, a distinct integer third argument, System.Single.MinValue, 999998, -1, empty
        ' strings and the Standard category. Only the name and the third argument vary among these
        ' three.
        m_CommonPriceMods.lPriceMods.Add( _
            New ScriptPriceMod("Paint - Color Match", False, _
            177, System.Single.MinValue, 999998, -1, "", _
            ScriptPriceModCategory.Standard, ""))


        m_CommonPriceMods.lPriceMods.Add( _
            New ScriptPriceMod("Paint - Color Reproduction", False, _
            178, System.Single.MinValue, 999998, -1, "", _
            ScriptPriceModCategory.Standard, ""))


        ' Its third argument, 186, falls between the line item values 183 and 187, so the
        ' order-wide and per-unit values interleave without overlapping.
        m_CommonPriceMods.lPriceMods.Add( _
            New ScriptPriceMod("Multicolor Door Charge", False, _
            186, System.Single.MinValue, 999998, -1, "", _
            ScriptPriceModCategory.Standard, ""))

        ' Both the list and its ScriptPriceMod objects are created with New inside the loop, so
        ' each container gets its own instances and no entry is shared between units. If
        ' m_lUnitPriceMods is empty, only the order-wide list above is set. The loop variable
        ' carries an m_ prefix but is a local, not a field.
        For Each m_LineItemPriceMods As PriceModContainer In m_lUnitPriceMods
            ' The argument 59 equals the number of Add calls that follow in this loop body.
            m_LineItemPriceMods.lPriceMods = New ScriptPriceModList(59)
            ' Entries are added in ascending order of their third argument, from 129 here to 565
            ' at the end. No third argument repeats within this list or matches any of the three
            ' order-wide entries.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Base Price", False, _
                129, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Footlock", False, _
                132, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Brickmould", False, _
                136, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Interior Capping", False, _
                140, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Exterior Capping", False, _
                141, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Multipoint Hardware", False, _
                143, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Keyed Alike Price", False, _
                145, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Sill Finish", False, _
                152, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' This entry passes 999999 in the fifth position, where most entries pass 999998.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Interior Frame Extension", False, _
                154, System.Single.MinValue, 999999, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Modular Sidelite", False, _
                172, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - Brickmould", False, _
                174, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - Door", False, _
                175, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Sill Extension", False, _
                183, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Exterior Capping", False, _
                187, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Exterior Extension", False, _
                188, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Interior Capping", False, _
                189, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Interior Extension", False, _
                190, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Brickmould Upcharge", False, _
                191, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Nailfin Upcharge", False, _
                192, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Transom Paint Charge", False, _
                193, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Modular Sidelite Exterior Capping", False, _
                194, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Modular Sidelite Interior Capping", False, _
                195, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Modular Sidelite Interior Extension", False, _
                196, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Modular Sidelite Exterior Extension", False, _
                197, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Custom Grill Price", False, _
                198, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Garden Panel", False, _
                205, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Keylock", False, _
                207, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Security Bar", False, _
                208, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Color Options", False, _
                209, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Grille Price", False, _
                212, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Nail Fin", False, _
                213, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Modular Sidelite Paint", False, _
                234, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' The third arguments jump from 234 to 531 here, run consecutively through 543, then
            ' skip 544 and resume at 545.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Low E Argon Glass", False, _
                531, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Bronze Glass", False, _
                532, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Grey Glass", False, _
                533, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Triple Thermo", False, _
                534, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Laminated Glass", False, _
                535, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Internal Blinds", False, _
                536, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Interior PVC J Trim", False, _
                537, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' Here and in several later entries, the fifth argument is System.Single.MaxValue
            ' rather than 999998.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - Grill", False, _
                538, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' The fifth argument here is 9999998, one digit longer than the 999998 used by most
            ' entries.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Custom Glass Price", False, _
                539, System.Single.MinValue, 9999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("V-Groove Glass", False, _
                540, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("D No Keylock", False, _
                541, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Mortise No Keylock", False, _
                542, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Mortise 2 Pt", False, _
                543, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Screen", False, _
                545, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Aluminum Mesh", False, _
                546, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Reinforcement", False, _
                547, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("D With Keylock", False, _
                548, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' Unlike the entries around it, this one passes 0 instead of System.Single.MinValue in
            ' the fourth position.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Mortise With Keylock", False, _
                549, 0, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Embossed Garden Panel", False, _
                554, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' The four consecutive paint entries, 555 to 558, all pass System.Single.MaxValue in
            ' the fifth position.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - 1 Side", False, _
                555, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - Exterior", False, _
                556, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - 2 Sides", False, _
                557, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Paint - 2 Different Colors", False, _
                558, System.Single.MinValue, System.Single.MaxValue, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' Both the fourth and fifth arguments depart from the common pattern here, with 0 and
            ' 999999.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Sandblast Glass", False, _
                562, 0, 999999, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Glue Chip Glass", False, _
                563, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Pinhead Glass", False, _
                564, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))


            ' This is the last of the 59 entries, which keeps the count passed to
            ' ScriptPriceModList equal to the number of Add calls in the loop.
            m_LineItemPriceMods.lPriceMods.Add( _
                New ScriptPriceMod("Minimum quantity not met", False, _
                565, System.Single.MinValue, 999998, -1, "", _
                ScriptPriceModCategory.Standard, ""))

        Next
    End Sub

End Class
