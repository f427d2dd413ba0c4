' Sets the price book before pricing runs and adjusts prices after it. RunPricing picks a price
' book ID from the project's Category5 code, the per-window price book answers and the
' price-book-year checks. It then lets the base class price the project and applies slider or
' general discounts, plus client discounts, to that result. SetCustomProcess flags a high-total
' project for custom processing unless a zone stop is found anywhere.
' CustomerNonDimensionalPricing overwrites entries in the inherited unit and mull price-mod lists
' with customer-group values, gated by quantity buckets and the ordered door count. The remaining
' helpers read window answers: distinct paint colours, glass area, sidelite glass, transom glass
' strength and pipe-delimited glass-price strings.
Option Strict Off
Option Explicit On

Imports WeltaRia.CommonConstants

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing
#Region "Declarations"
    '---------- Result channels ----------
    ' Inherited properties to receive the pricing results:
    '   m_lUnitPriceMods
    '   m_lMullPriceMods
#End Region

    ' This method collects the paint colors of all windows and counts the unique ones in a project.
    ' Finally it substracts 1 from the result.
    Private Function GetNumberofUniquePaintColors() As Integer
        ' Collects raw colour answers from every window, including repeats; duplicates and
        ' placeholder answers are removed later by GetUniqueStringCount.
        Dim oCollection As New List(Of String)
        Dim strValue As String = ""
        For Each oWindow As Window In m_Common.Windows
            Dim oQuestionGroup As QuestionGroup
            oQuestionGroup = oWindow.QuestionGroups(qgCOLORFINISH)
            If Not oQuestionGroup Is Nothing Then
                ' Exterior/Kitchen paint color
                strValue = ""
                ' Each call's return value decides whether to add, and the value added is whatever
                ' strValue holds after the call, because strValue is passed as the fifth argument.
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Paint Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, qCOLORFINISH_EXTERIORCOLOR, True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Exterior Standard Colors", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Exterior Frame Stopper Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Exterior Frame Paint Colors", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Exterior Slab Standard Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Exterior Glass Moulding Paint Colors", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Exterior Post Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Screen Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

                ' Interior paint color
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, qCOLORFINISH_INTERIORCOLOR, True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Interior Frame Paint Colors", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Interior Slab Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Interior Glass Moulding Paint Colors", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Interior Post Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

                ' Birds mouth paint color
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Painted Frame Exterior Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Painted Frame Interior Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Painted Exterior Slab Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If
                If Len(GetQuestionCurrentBackEndValue(oWindow, qgCOLORFINISH, "Painted Interior Slab Color", True, strValue)) > 0 Then
                    oCollection.Add(strValue)
                End If

            End If
            'this is part of paint apps.
            If Not oWindow.Grilleapp Is Nothing Then
                ' The grille app is read only when it has questions; it uses the overload that
                ' takes the app itself instead of a window and group name.
                If oWindow.Grilleapp.Questions.Count > 0 Then
                    strValue = ""
                    If Len(GetQuestionCurrentBackEndValue(oWindow.Grilleapp, "Painted Color", True, strValue)) > 0 Then
                        oCollection.Add(strValue)
                    End If
                End If
            End If

        Next

        'series 35 questions
        Dim orQuestionGroup As QuestionGroup
        ' Frame Accessories is a project-wide wrapping group rather than a per-window one, so it
        ' is read once after the window loop.
        orQuestionGroup = m_Common.WrappingQuestionGroups("Frame Accessories")
        If Not orQuestionGroup Is Nothing Then

            If Len(GetQuestionCurrentBackEndValue(orQuestionGroup.Questions("Exterior Frame Accessories Color"), True, strValue)) > 0 Then
                oCollection.Add(strValue)
            End If
        End If
        ' These answers are listed as exceptions, so they never count as distinct colours; after
        ' trimming, a match must be exact.
        Dim usableValues As New List(Of String)
        usableValues.Add("Unanswered")
        usableValues.Add("Primed")
        usableValues.Add("White #141")
        usableValues.Add("Color match")
        usableValues.Add("No Paint")
        usableValues.Add("Other Gentek Color")
        usableValues.Add("Reproduction of Color Match")
        Dim uCount As Integer = GetUniqueStringCount(oCollection, usableValues)
        ' The >= 1 guard keeps a zero count from going negative. Example: Red, Red, Blue and
        ' Primed give 2 distinct colours, which becomes 1 here.
        If uCount >= 1 Then uCount -= 1
        ' One more is taken off if any window is painted with different exterior and interior
        ' colours; Exit For makes this happen at most once. Continuing the example, 1 becomes 0.
        If uCount > 0 Then
            For Each owindow As Window In m_Common.Windows
                If GetQuestionCurrentBackEndValue(owindow, qgCOLORFINISH, "Paint", True, strValue) = "Yes (Exterior and Interior Different)" Then
                    uCount -= 1
                    Exit For
                End If
            Next
        End If
        Return uCount
    End Function

    ''' <summary>
    ''' The function takes a list of strings and strings to be removed from the list
    ''' It checks if a string in the source list is unique and if it is not to be removed.
    ''' </summary>
    ''' <returns>Integer</returns>
    Private Function GetUniqueStringCount(ByVal strArray As List(Of String), Optional ByVal strExceptions As List(Of String) = Nothing) As Integer
        ' Counts distinct values by linear search, so the cost grows with the square of the list
        ' size. A Nothing list returns 0.
        Dim nCount As Integer = 0
        Dim usableValues As New List(Of String)
        If Not strArray Is Nothing Then

            ' Trims the caller's list in place, so the caller sees the trimmed strings afterwards;
            ' the exception strings themselves are not trimmed.
            For i As Integer = 0 To strArray.Count - 1
                strArray(i) = Trim(strArray(i))
            Next
            For j As Integer = 0 To strArray.Count - 1
                Dim bAllowed As Boolean = True
                If Not strExceptions Is Nothing Then
                    For Each strException As String In strExceptions
                        ' An item that equals any exception is skipped entirely. Example: " A", "A
                        ' ", "B" and "Primed" with Primed excluded give a count of 2.
                        If strException = strArray(j) Then bAllowed = False : Exit For
                    Next
                End If
                If bAllowed Then
                    If usableValues.Count = 0 Then
                        usableValues.Add(strArray(j))
                    Else
                        Dim bExists As Boolean = False
                        For Each usableValue As String In usableValues
                            If usableValue = strArray(j) Then
                                bExists = True
                                Exit For
                            End If
                        Next
                        If Not bExists Then usableValues.Add(strArray(j))
                    End If
                End If
            Next

            Return usableValues.Count
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Adds the custom-colour answer, upper-cased with spaces removed, to strArray only when both
    ''' questions exist and the colour question has an answer. The colour question must also be
    ''' visible or have CommonLogicValue Zero. Its backend answer must equal strValue when case and
    ''' spaces are ignored; for example, "Custom Color" matches "CUSTOMCOLOR".
    ''' </summary>
    Private Sub ValidateCustomColor(ByVal oColorQ As Question, ByVal oCustomColorQ As Question, ByVal strValue As String, ByRef strArray As List(Of String))
        If Not oColorQ Is Nothing AndAlso Not oCustomColorQ Is Nothing Then
            If oColorQ.Visible Or oColorQ.CommonLogicValue = CommonLogicValues.Zero Then
                If Not oColorQ.CurrentAnswer Is Nothing Then
                    If oColorQ.CurrentAnswerBackendName.ToUpper.Replace(" ", "") = strValue.ToUpper.Replace(" ", "") Then
                        strArray.Add(oCustomColorQ.CurrentStringValue.ToUpper.Replace(" ", ""))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a pipe-terminated list of the distinct "Client Pricebook Setting" answers across
    ''' windows, for example "H2015|SLIDER2016USD|". Windows without that question are skipped.
    ''' </summary>
    Private Function GetQAndAPricebookSettings(ByVal oCommon As VSACommon) As String
        GetQAndAPricebookSettings = ""
        For Each oW As Window In oCommon.Windows
            Dim q As Question = CSSharedFunctions.GetQuestion(oW, "Unit Type", "Client Pricebook Setting")
            If Not q Is Nothing Then
                ' Duplicates are detected with a substring test on the accumulated text, so a
                ' value contained in an earlier entry is not added again.
                If Not GetQAndAPricebookSettings.Contains(q.CurrentStringValue) Then
                    GetQAndAPricebookSettings &= q.CurrentStringValue & "|"
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' The price book ID must be settled before MyBase.RunPricing, which prices with
    ''' m_iPriceBookID. The discount steps run afterwards on the priced project.
    ''' </summary>
    Protected Overrides Sub RunPricing()
        'Forced the projects to go to the latest auto pricebook every load
        Dim strQandAPBValue As String = ""
        strQandAPBValue = GetQAndAPricebookSettings(m_Common)
        ' A known Category5 fixes the book directly. H2009 and SLIDER2013CAD move to books 8 and
        ' 9, and Category5 is rewritten, when the 2015 or 2016 book is selected. Any other
        ' Category5 leaves m_iPriceBookID unchanged.
        If m_Common.Category5 <> "" Then
            Select Case m_Common.Category5
                Case "H2009"
                    m_iPriceBookID = 1
                    If CSSharedFunctions.IsPriceBookSelected(m_Common, 2015) Then
                        If m_iPriceBookID <> 8 Then
                            m_iPriceBookID = 8
                            m_Common.Category5 = "H2015"
                        End If
                    End If
                Case "H2015"
                    m_iPriceBookID = 8
                Case "SLIDER2013CAD"
                    m_iPriceBookID = 7
                    If CSSharedFunctions.IsPriceBookSelected(m_Common, 2016) Then
                        If m_iPriceBookID <> 9 Then
                            m_iPriceBookID = 9
                            m_Common.Category5 = "SLIDER2016USD"
                        End If
                    End If
                Case "SLIDER2016USD"
                    m_iPriceBookID = 9
            End Select
        Else
            ' With no Category5, slider doors switch to book 9 and record SLIDER2016USD when a
            ' window answer names it, matched case-insensitively, or when the 2016 book is
            ' selected.
            If (CSSharedFunctions.IsThisASliderDoor(m_Common) = True) Then
                If strQandAPBValue.ToUpper.Contains("SLIDER2016USD") Then
                    m_iPriceBookID = 9
                    m_Common.Category5 = "SLIDER2016USD"
                End If
                If CSSharedFunctions.IsPriceBookSelected(m_Common, 2016) Then
                    If m_iPriceBookID <> 9 Then
                        m_iPriceBookID = 9
                        m_Common.Category5 = "SLIDER2016USD"
                    End If
                End If

            Else
                ' Non-slider projects on book 1 move to book 8 when a window answer names H2015 or
                ' the 2015 book is selected. This branch leaves Category5 empty.
                If m_iPriceBookID = 1 Then
                    If strQandAPBValue.ToUpper.Contains("H2015") Then
                        m_iPriceBookID = 8
                    End If
                End If
                If CSSharedFunctions.IsPriceBookSelected(m_Common, 2015) Then
                    If m_iPriceBookID <> 8 Then
                        m_iPriceBookID = 8
                    End If

                End If
            End If
        End If

        'Finally, run the pricing code
        MyBase.RunPricing()
        ' Slider projects get slider, grille, extension and custom-dimension adjustments; all
        ' other projects get custom and price-mod discounts. Both paths apply client discounts
        ' last, unless the current user is restricted to list pricing.
        If Not GetSliderMainWindow(m_Common) Is Nothing Then
            Apply_Slider_Custom_Discounts(m_Common)
            Apply_Grille_Custom_Discount(m_Common)
            Apply_Extension_Custom_Discount(m_Common)
            ApplySliderCustomDimensionsUpcharge(m_Common)
            If Not isCurrentUserSetToListPricingOnly(m_Common) Then ApplyClientDiscounts(m_Common)
        Else
            ApplyCustomDiscounts(m_Common)
            Apply_PriceMod_Custom_Discounts(m_Common)
            If Not isCurrentUserSetToListPricingOnly(m_Common) Then ApplyClientDiscounts(m_Common)
        End If

    End Sub

    ''' <summary>
    ''' A user's explicit choice is left untouched. Otherwise CustomProcess is reset to False and
    ''' set True only when the total reaches 999999 and no zone stop exists. For example, a total of
    ''' 1,200,000 with no zone stops gives True, and a total of 500 gives False.
    ''' </summary>
    Public Sub SetCustomProcess(ByRef SourceCommon As VSACommon)

        Dim fTotalPrice As Single
        Dim bStopIsZone As Boolean

        fTotalPrice = GetTotalPrice(SourceCommon)

        If SourceCommon.UserSelectedCustomProcess = False Then

            SourceCommon.CustomProcess = False

            If fTotalPrice >= 999999 Then

                'Assume false
                bStopIsZone = False

                ' Zone stops are searched in window dimensions, window question groups, grille app
                ' questions and finally the project-wide wrapping groups. The flag stops each
                ' later search once a stop is found, even though the outer window loop keeps
                ' iterating.
                For Each oW As Window In SourceCommon.Windows
                    For Each oDim As Dimension In oW.Dimensions
                        If oDim.StopType = ZALDETIA.CommonLibrary.StopTypeEnum.Zone Then
                            bStopIsZone = True
                            Exit For
                        End If
                    Next
                    If bStopIsZone = False Then
                        For Each oQG As QuestionGroup In oW.QuestionGroups
                            For Each oQ As Question In oQG.Questions
                                If oQ.StopType = ZALDETIA.CommonLibrary.StopTypeEnum.Zone Then
                                    bStopIsZone = True
                                    Exit For
                                End If
                            Next
                            If bStopIsZone = True Then Exit For
                        Next
                    End If
                    'check paintapps
                    If bStopIsZone = False Then
                        If Not oW.Grilleapp Is Nothing Then
                            For Each oQ As Question In oW.Grilleapp.Questions
                                If oQ.StopType = ZALDETIA.CommonLibrary.StopTypeEnum.Zone Then
                                    bStopIsZone = True
                                    Exit For
                                End If

                            Next


                        End If
                    End If

                Next

                If bStopIsZone = False Then
                    For Each oQG As QuestionGroup In SourceCommon.WrappingQuestionGroups
                        For Each oQ As Question In oQG.Questions
                            If oQ.StopType = ZALDETIA.CommonLibrary.StopTypeEnum.Zone Then
                                bStopIsZone = True
                                Exit For
                            End If
                        Next
                        If bStopIsZone = True Then Exit For
                    Next
                End If
                If bStopIsZone = False Then
                    SourceCommon.CustomProcess = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The results are written into m_lUnitPriceMods and m_lMullPriceMods; the function's own
    ''' return value is left at 0.
    ''' </summary>
    Private Function CustomerNonDimensionalPricing() As Double
        Dim CustomerGroups() As String = Nothing

        GetCustomerGroups(CustomerGroups)
        ''adjust the default save pricing 
        If Not CustomerGroups Is Nothing Then
            ' GetCustomerGroups sizes the array as count minus 1, so with no available discounts
            ' UBound is -1 and both lists are left unchanged.
            If UBound(CustomerGroups, 1) >= 0 Then
                CustomerSpecificPricing(m_lUnitPriceMods, CustomerGroups)
                CustomerSpecificPricing(m_lMullPriceMods, CustomerGroups)
            End If
        End If

    End Function
    ''' <summary>
    ''' Looks for price mods named "Base:Group" whose group text contains one of the customer
    ''' groups. Each match copies its value onto the sibling mod named "Base" in the same container.
    ''' Values of 0, or of 999998 or more in magnitude, are ignored.
    ''' </summary>
    Private Sub CustomerSpecificPricing(ByVal PriceMods As NonCS_Pricing.PriceModContainerList, ByVal strCustomerGroups() As String)

        'THIS FUNCTION WORKS UNLISS THERE IS ONLY ONE FOUND Name == bucketname that is divided in more than 1 bucket
        If Not strCustomerGroups Is Nothing Then
            For Each oPriceModsContainer As NonCS_Pricing.PriceModContainer In PriceMods
                If Not oPriceModsContainer Is Nothing Then
                    For Each oNVP As NonCS_Pricing.ScriptPriceMod In oPriceModsContainer.lPriceMods
                        If Not oNVP Is Nothing Then
                            If oNVP.Name.Contains(":") Then
                                For Each strCustomerGroup As String In strCustomerGroups
                                    ' The group test is a substring match, so a group name that is
                                    ' a prefix of another group's name also matches.
                                    If oNVP.Name.Contains(":" & strCustomerGroup) Then
                                        If oNVP.Value <> 0 And oNVP.Value > -999998 And oNVP.Value < 999998 Then
                                            For Each onvp2 As NonCS_Pricing.ScriptPriceMod In oPriceModsContainer.lPriceMods
                                                If onvp2.Name = oNVP.Name.Split(":")(0) Then
                                                    Dim iPriceTotal As Double = oNVP.Value
                                                    Dim iPriceperGate As Double = onvp2.Value
                                                    Dim oambl As ZALDETIA.CommonLibrary.DiscountBucketList
                                                    Dim fGatesOrdered As Single

                                                    Dim oc As ParadigmPlus.VSACommon = m_Common
                                                    ' The text between the first and second colons
                                                    ' selects the discount buckets. The door count then
                                                    ' decides whether the override applies.
                                                    oambl = GetDiscountBuckets(m_Common, oNVP.Name.Split(":")(1))
                                                    fGatesOrdered = GetOrderNumberOfDoors(oc)

                                                    Dim i As Integer = 0
                                                    If Not oambl Is Nothing Then
                                                        If oambl.Count = 0 Then
                                                            'means there is no dif in price by quantity ordered
                                                            onvp2.Value = iPriceTotal
                                                        Else
                                                            For i = 0 To oambl.Count - 1
                                                                ' Bucket bounds are inclusive. Example:
                                                                ' "Hinge:Dealer" is 12 and "Hinge" is 15; with 10
                                                                ' doors and a 5–20 bucket, Hinge becomes 12. With 30
                                                                ' doors and only that bucket, Hinge stays 15.
                                                                If fGatesOrdered >= oambl(i).LowThreshold And fGatesOrdered <= oambl(i).HighThreshold Then
                                                                    onvp2.Value = iPriceTotal
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        'this is if there is no bucket, pricing is good
                                                        onvp2.Value = iPriceTotal
                                                    End If
                                                    ' Only the first sibling whose name matches is
                                                    ' updated.
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the buckets of the first discount whose name contains the requested name, ignoring
    ''' case. It returns Nothing when there is no match or no discount list, which callers treat as
    ''' "apply the price".
    ''' </summary>
    Private Function GetDiscountBuckets(ByVal oc As ParadigmPlus.VSACommon, ByVal DiscountNameToCheck As String) As ZALDETIA.CommonLibrary.DiscountBucketList
        Dim ofinalbucketAmount As ZALDETIA.CommonLibrary.DiscountBucketList = Nothing
        If Not oc.AvailableDiscountInfos Is Nothing Then
            Dim i As Integer = 0
            For i = 0 To oc.AvailableDiscountInfos.Count - 1
                If oc.AvailableDiscountInfos(i).Name.ToUpper.Contains(DiscountNameToCheck.ToUpper) Then
                    ofinalbucketAmount = oc.AvailableDiscountInfos(i).Buckets
                    Exit For
                End If
            Next
        End If
        Return ofinalbucketAmount
    End Function
    ''' <summary>
    ''' Returns the largest of three counts: the door count parsed from LineItemExtraField3 (0 if
    ''' not numeric), the quote's configurator door total, and the first window set's group
    ''' quantity. Any exception returns 0.
    ''' </summary>
    Private Function GetOrderNumberOfDoors(ByVal oc As ParadigmPlus.VSACommon) As Integer
        GetOrderNumberOfDoors = 0
        Try
            Dim iLineItemQty As Object
            Dim iLineItemNumberOfDoors As Integer = 0
            Dim iQuoteNumberOfDoors As Integer = 0
            Integer.TryParse(oc.LineItemExtraField3, iLineItemNumberOfDoors)
            iQuoteNumberOfDoors = 0
            If Not LibraryObject Is Nothing Then
                If (Not LibraryObject.Quote Is Nothing) Then
                    iQuoteNumberOfDoors = LibraryObject.Quote.TotalNumberOfDoorsInConfigurator
                End If
            End If
            ' Option Strict Off lets this Object quantity be compared late-bound with the Integer
            ' totals below.
            iLineItemQty = oc.WindowSets(0).ParentWindowGroup.Quantity
            'Make sure we reset for doors
            If (oc.WindowSets(0).SeriesID = 20) Then
                iLineItemQty = 0
            End If
            If iLineItemQty > iQuoteNumberOfDoors Then iQuoteNumberOfDoors = iLineItemQty
            GetOrderNumberOfDoors = Math.Max(iLineItemNumberOfDoors, iQuoteNumberOfDoors)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Resizes the caller's array to match AvailableDiscounts and fills it with their names in
    ''' order; an empty discount list yields an empty array.
    ''' </summary>
    Private Sub GetCustomerGroups(ByRef cusGroups() As String)
        ReDim cusGroups(m_Common.AvailableDiscounts.Count - 1)
        For i As Integer = 0 To m_Common.AvailableDiscounts.Count - 1
            cusGroups(i) = m_Common.AvailableDiscounts(i).Name
        Next
    End Sub
    ''' <summary>
    ''' Returns the index-th field of a pipe-delimited string, or "" when the index is out of range.
    ''' For example, "A|B|C" with index 1 gives "B", and with index 3 gives "".
    ''' </summary>
    Private Function DecodeGlassPricing(ByVal sourcestring As String, ByVal index As Integer) As String
        DecodeGlassPricing = ""
        Dim arrayGPrice As String() = sourcestring.Split("|")

        Try
            If index < arrayGPrice.Length And index >= 0 Then
                DecodeGlassPricing = arrayGPrice(index)
            End If
        Catch exGlassPricing As Exception
            DecodeGlassPricing = ""
        End Try
    End Function
    ''' <summary>
    ''' Sums glass areas after each side is rounded up to a whole number and then up to an even
    ''' number.
    ''' </summary>
    Private Function GetWindowArea(ByVal window As Window) As Double
        Dim height As Integer
        Dim width As Integer
        GetWindowArea = 0
        height = 0
        width = 0
        If Not window Is Nothing Then
            If Not window.glass Is Nothing Then
                If window.glass.Count > 0 Then
                    For myLoop As Integer = 0 To window.glass.Count - 1
                        If Not window.glass(myLoop) Is Nothing Then
                            height = 0
                            width = 0
                            If window.glass(myLoop).Height > 0 Then
                                ' For example, a height of 23.2 ceils to 24 and stays 24, while
                                ' 24.5 ceils to 25 and becomes 26. With a width of 30.1, which
                                ' becomes 32, the area is 24 × 32 = 768.
                                height = Decimal.Ceiling(window.glass(myLoop).Height)
                                If height Mod 2 = 1 Then height += 1
                            End If
                            If window.glass(myLoop).Width > 0 Then
                                width = Decimal.Ceiling(window.glass(myLoop).Width)
                                If width Mod 2 = 1 Then width += 1
                            End If
                            ' Each glass with both sides known adds its area, and 0 is returned
                            ' when no glass has both.
                            If height > 0 And width > 0 Then GetWindowArea += height * width
                        End If
                    Next
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' True only for fixed, picture and TPF windows that have a qualifying direct-set sidelite
    ''' option and a sidelite glass family other than "No Glass" or "Standard Complete Line". Any
    ''' error while reading the answers leaves the result False.
    ''' </summary>
    Private Function IsSideliteWithCustomGlass(ByVal oWindow As Window) As Boolean
        IsSideliteWithCustomGlass = False
        Dim strGlassFamily As String
        Select Case oWindow.ProductType
            Case ProductTypes.FIXEDSREW, ProductTypes.PICTURE, ProductTypes.TPF

                Try
                    If Not oWindow.QuestionGroups("Unit Type") Is Nothing Then
                        If Not oWindow.QuestionGroups("Unit Type").Questions("Direct Set Sidelite Options") Is Nothing Then

                            Select Case oWindow.QuestionGroups("Unit Type").Questions("Direct Set Sidelite Options").CurrentAnswerBackendName
                                Case "PVC Direct Set", "Full Lite", "1/2 Lite", "53", "64", "3/4 Lite"
                                    If Not oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
                                        strGlassFamily = oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName
                                        If strGlassFamily = "No Glass" Or strGlassFamily = "Standard Complete Line" Then
                                            IsSideliteWithCustomGlass = False
                                        Else
                                            IsSideliteWithCustomGlass = True
                                        End If
                                    Else
                                        IsSideliteWithCustomGlass = False
                                    End If

                            End Select

                        End If
                    End If
                Catch exSDL As Exception

                End Try

            Case Else
                IsSideliteWithCustomGlass = False
        End Select
    End Function
    ''' <summary>
    ''' Returns the door-panel "Standard Glass Strength" answer upper-cased. It returns "" when the
    ''' group, question or answer is missing, or when the answer is "Unanswered" in any letter case.
    ''' </summary>
    Private Function GetTransomGlassStrength(ByVal oW As Window) As String
        GetTransomGlassStrength = ""
        If Not oW.QuestionGroups(qgDOORPANEL) Is Nothing Then
            If Not oW.QuestionGroups(qgDOORPANEL).Questions("Standard Glass Strength") Is Nothing Then
                If Not oW.QuestionGroups(qgDOORPANEL).Questions("Standard Glass Strength").CurrentAnswer Is Nothing Then
                    If oW.QuestionGroups(qgDOORPANEL).Questions("Standard Glass Strength").CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then
                        GetTransomGlassStrength = ""
                    Else
                        GetTransomGlassStrength = oW.QuestionGroups(qgDOORPANEL).Questions("Standard Glass Strength").CurrentAnswerBackendName.ToUpper
                    End If

                End If
            End If
        End If
    End Function
End Class
