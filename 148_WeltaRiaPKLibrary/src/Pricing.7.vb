Imports System.Drawing
Imports ZALDETIA.CommonLibrary.NameValue

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

    ''' <summary>
    ''' Only discounts whose name starts with "S|" and splits into exactly six "|" fields are used.
    ''' Field 1 is the price mod name searched for. Field 2 must equal the series short code. Field
    ''' 3 goes to Slider_code_validation and field 4 to the jamb depth check. Field 5 decides how
    ''' kvp.Value is applied. Names with any other field count are skipped silently.
    ''' </summary>
    Private Sub Apply_Slider_Custom_Discounts(ByVal oC As WeltaRia.VSACommon)
        'Pricing.Apply_Slider_Custom_Discounts
        Dim arrCodeSplit() As String
        Dim fCalculatedDiscount As Single
        Dim sStrippedPriceModName As String
        Dim lstDoorsInGroup As List(Of String)
        Dim oW As Windowset
        Dim bDoorProduct As Boolean
        Dim iCntr As Integer
        Dim dCalculatedPriceModValue As Double
        Dim strAffectedUnit As String
        Dim iExistingModCntr As Integer
        Dim oExist As clsNameValueVisible


        For Each kvp As CommonLibrary.NameValue.clsNamefValue In oC.AvailableDiscounts
            If kvp.Name.ToUpper.StartsWith("S|") = True Then
                arrCodeSplit = kvp.Name.Split(CChar("|"))
                If arrCodeSplit.Length() = 6 Then 'If it is the correct number of values
                    fCalculatedDiscount = 0
                    sStrippedPriceModName = arrCodeSplit(1)
                    iCntr = 0
                    'Validate that the doors in this group meet the Modifier Code requirements
                    If Slider_code_validation(oC, arrCodeSplit(3)) = True Then
                        If arrCodeSplit(2) = SliderDiscountGetSeriesShortCode(oC) Then 'if its the correct series used
                            If SliderCode_Validate_Jamb_depth(oC, arrCodeSplit(4)) = True Then 'If the jamb fits 
                                lstDoorsInGroup = New List(Of String)
                                If oC.WindowSets.Count() > 1 Then 'If there is more than one WindowSet... will always add the door to the collection of doors withOUT this check if code is run before any windows are added... it will see the ONE windowset added as the first windowset before it is populated.
                                    For Each oW In oC.WindowSets
                                        If oW.VisualIndicator <> "" Then
                                            bDoorProduct = False
                                            Select Case oW.ProductType
                                                Case ProductTypes.ActiveDoor, ProductTypes.PassiveDoor, ProductTypes.MainDoor, ProductTypes.PivotDoor
                                                    bDoorProduct = True
                                                Case Else
                                                    bDoorProduct = False
                                            End Select
                                            If bDoorProduct = True Then
                                                If oW.VisualIndicator.Length() >= 2 Then
                                                    ' The first character of the visual indicator is
                                                    ' dropped. An indicator of "A3" gives "Unit 3", and
                                                    ' a one-character indicator is ignored.
                                                    lstDoorsInGroup.Add("Unit " & oW.VisualIndicator.Substring(1))
                                                End If
                                            End If

                                        End If
                                    Next
                                End If

                                'Step through each door in the group checking to see if it is in the first 4 characters of the price mod name
                                Do
                                    iCntr = FindPriceModIndex(oC, sStrippedPriceModName.ToUpper, iCntr)
                                    If iCntr >= 0 Then
                                        dCalculatedPriceModValue = 0
                                        strAffectedUnit = ""

                                        strAffectedUnit = oC.PricingModifiers(iCntr).Name

                                        ' A code whose last field ends in "P" treats kvp.Value as
                                        ' a multiplier of the matched price mod's ValueD. Any
                                        ' other code uses kvp.Value as the amount. Either way the
                                        ' result is then rounded to cents and subtracted from
                                        ' zero, which flips its sign before it is added to the
                                        ' discount.
                                        If arrCodeSplit(5).ToUpper.EndsWith("P") = True Then
                                            If oC.PricingModifiers(iCntr) Is Nothing = False Then
                                                dCalculatedPriceModValue = oC.PricingModifiers.Item(iCntr).ValueD * kvp.Value
                                                'need to round the value and check again
                                                If Decimal.Compare(Decimal.Round(CDec(dCalculatedPriceModValue - 0.01), 0, MidpointRounding.ToEven), Decimal.Round(CDec(dCalculatedPriceModValue), 0, MidpointRounding.ToEven)) <> 0 Then
                                                    ' Rounds to whole units, but first tries the value
                                                    ' less one cent, so an exact half rounds down
                                                    ' instead of to the even neighbour. For 13.5, 13.49
                                                    ' rounds to 13 and 13.5 rounds to 14; they differ,
                                                    ' so 13 is kept. For 12.5 both round to 12.
                                                    dCalculatedPriceModValue = Decimal.Round(CDec(dCalculatedPriceModValue - 0.01), 0, MidpointRounding.ToEven)
                                                Else
                                                    dCalculatedPriceModValue = Decimal.Round(CDec(dCalculatedPriceModValue), 0, MidpointRounding.ToEven)
                                                End If
                                            End If
                                        Else
                                            'use the discount value passed rather than the pricemod value f/ clsNamefValue
                                            dCalculatedPriceModValue = kvp.Value
                                        End If

                                        'Dbl price mods are negative for good reason, round it and make sure it is negative for any math we perform on it
                                        dCalculatedPriceModValue = Decimal.Subtract(CDec(0), Decimal.Round(CDec(dCalculatedPriceModValue), 2, MidpointRounding.ToEven))

                                        'validate this unit is valid for the Modifier
                                        If lstDoorsInGroup.Count() > 0 Then 'if the group has non door products then only doors should get the discounts
                                            For Each sDoorName In lstDoorsInGroup
                                                ' Matching is a case-insensitive substring test on
                                                ' the price mod name. Each door name found in it
                                                ' adds the amount once more.
                                                If strAffectedUnit.ToUpper.Contains(sDoorName.ToUpper) = True Then 'see if the unit is in the Modifier name
                                                    fCalculatedDiscount = fCalculatedDiscount + dCalculatedPriceModValue
                                                End If
                                            Next
                                        Else 'If there are no sliders or Patio Swings independant from the discounted productt add the discount
                                            ' With an empty door list, every price mod found under
                                            ' the stripped name gets the discount. This happens
                                            ' with a single window set, or when no door has a
                                            ' usable indicator.
                                            fCalculatedDiscount = fCalculatedDiscount + dCalculatedPriceModValue
                                        End If

                                        'create associated new pricemod as needed
                                        iExistingModCntr = FindPriceModIndex(oC, strAffectedUnit & " Discount", 0)
                                        If iExistingModCntr >= 0 Then 'Update the existing price mod
                                            ' Discounts are negative, so the existing "Discount"
                                            ' mod is overwritten only when the new amount is
                                            ' lower. That keeps the larger discount: an existing
                                            ' -20 becomes -30, but stays -20 when the new amount
                                            ' is -10.
                                            If fCalculatedDiscount <> 0 AndAlso CDbl(oC.PricingModifiers(iExistingModCntr).Value) > fCalculatedDiscount = True Then
                                                oC.PricingModifiers(iExistingModCntr).Value = CStr(fCalculatedDiscount)
                                            End If
                                            ' The running total is cleared after each matched
                                            ' price mod, so a discount never carries into the next
                                            ' modifier found.
                                            fCalculatedDiscount = 0
                                        Else
                                            'add a new price mod unless it equals 0
                                            If fCalculatedDiscount <> 0 Then
                                                oExist = New clsNameValueVisible
                                                oExist.Name = strAffectedUnit & " Discount"
                                                oExist.Value = CStr(fCalculatedDiscount)
                                                oC.PricingModifiers.Add(oExist)
                                                fCalculatedDiscount = 0
                                            End If
                                        End If
                                    End If
                                Loop Until iCntr <= 0
                            End If

                        End If
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' X and Y of the returned point flag a custom width and a custom height. Any exception is
    ''' swallowed, so a failure leaves the price mods without an upcharge rather than raising an
    ''' error.
    ''' </summary>
    Private Sub ApplySliderCustomDimensionsUpcharge(ByVal oC As VSACommon)
        Try
            Dim adjustForCustomWidth As Boolean
            Dim adjustForCustomHeight As Boolean
            Dim orCustom As System.Drawing.PointF = Me.IsSliderDimensionCustom(oC)

            adjustForCustomWidth = (orCustom.X = 1)
            adjustForCustomHeight = (orCustom.Y = 1)

            If adjustForCustomWidth = True OrElse adjustForCustomHeight = True Then
                'Calculate any upcharge
                Dim percentageUpcharge As Single = CSng(Me.ApplySliderCustomDimensionsUpcharge_calculatePercentageUpcharge(oC))

                'If there is an upcharge, then go create some pricemods and add it to the PriceModList
                If (percentageUpcharge > 0.0) Then
                    Me.ApplySliderCustomDimensionsUpcharge_insertPriceMods(oC, percentageUpcharge, adjustForCustomWidth, adjustForCustomHeight)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when there is no client integration ID, when no bucket qualifies, or when anything
    ''' throws. That includes a non-numeric attrvalue, which discards buckets already read. There is
    ''' no As clause, so the result is an Object that the caller converts with CSng.
    ''' </summary>
    Private Function ApplySliderCustomDimensionsUpcharge_calculatePercentageUpcharge(ByVal oC As VSACommon)

        Dim percentageUpcharge As Single = 0.0
        Try
            Dim bucketsList As New List(Of UpchargeBucketStruc)
            Dim bestBucket As UpchargeBucketStruc

            'Get Client Operating Company Integration Factor
            Dim OpCogroupBackendName As String = GetClientIntegrationID(oC).ToUpper

            If OpCogroupBackendName <> "" Then
                'Get Client Group and Region Info
                Dim GroupRegion As String = GetClientGroupRegionInfo(oC).ToUpper

                'Get the current product type and series code
                Dim strGenericProductType As String = getGenericProductType(oC).ToUpper

                'Prepare to read the attributes table for the buckets
                Dim oDA As New PKDataAccess(Me)
                Dim oDT As DataTable = Nothing
                Dim oDS As DataSet = Nothing
                ' Dates are zero-padded year/month/day strings, so string comparison follows
                ' calendar order. A row applies from its attr2 date up to, but not including, its
                ' attr3 date.
                Dim sQuery As String = "SELECT attr1, attrvalue FROM attributes where attr1 LIKE '" & strGenericProductType.Replace("'", "''") & "%' AND attr2 <= '" & Format(Today, "yyyy/MM/dd") & "' AND attr3 > '" & Format(Today, "yyyy/MM/dd") & "' AND groupID = 470"

                'Read in the buckets into the buckets list
                oDS = oDA.ExecuteQuery(sQuery)
                If oDS IsNot Nothing AndAlso oDS.Tables.Count > 0 Then
                    oDT = oDS.Tables(0)

                    If oDT IsNot Nothing Then
                        For Each oDR As DataRow In oDT.Rows

                            ' Each value looks like "SLC GRR Upcharge Opco and Regions"
                            ' And then the percentage upcharge is the value
                            Dim pkeySplit() As String = oDR.Item(0).ToString.Split(" "c)

                            ' attr1 is read as space-separated words. The first holds the product
                            ' type, the second the operating company or region name, and the
                            ' optional third the filters.
                            If pkeySplit.Length > 0 AndAlso pkeySplit(0) IsNot Nothing AndAlso pkeySplit(0).Contains(strGenericProductType) = True Then

                                Dim opCoAndRegionGroupName As String = ""
                                If pkeySplit.Length > 1 AndAlso pkeySplit(1) IsNot Nothing Then
                                    opCoAndRegionGroupName = pkeySplit(1)
                                End If

                                ' Level 4 means the operating company matched, 3 the client group
                                ' region, and 1 a blank or "ALL" name. Any other name stays 0 and
                                ' the row is dropped. The stored name is compared against
                                ' upper-cased values without case folding, so it must be stored in
                                ' upper case to match.
                                Dim bucketLevel As String = CStr(0)

                                'If the operating company and group exists in the bucket name
                                If opCoAndRegionGroupName = OpCogroupBackendName Then
                                    bucketLevel = CStr(4)
                                ElseIf GroupRegion <> "" AndAlso opCoAndRegionGroupName = GroupRegion Then
                                    bucketLevel = CStr(3)
                                ElseIf opCoAndRegionGroupName = "" OrElse opCoAndRegionGroupName = "ALL" Then
                                    bucketLevel = CStr(1)
                                End If

                                If CDbl(bucketLevel) > 0 Then

                                    ' The PivotDoor does not want pricing by the product code
                                    ' we are ignoring that requirement and just applying the 
                                    ' upcharge whenever the product type is the same (since it
                                    ' only is valid for Outswings/Inswings as of 09/11/2017
                                    Dim filters As String
                                    If pkeySplit.Length > 2 Then
                                        filters = pkeySplit(2)
                                    Else
                                        filters = ""
                                    End If

                                    ' The filters need to apply to all the windows
                                    Dim matchesFilters = True
                                    ' A bucket is kept only if its filters accept every window.
                                    ' With no windows it is always kept.
                                    For Each oW As Window In oC.Windows
                                        If Not IsDiscountBucketApplicable(oW, filters, False) Then
                                            matchesFilters = False
                                            Exit For
                                        End If
                                    Next
                                    If matchesFilters Then
                                        ' The backend value is still the hishest 2 characters
                                        ' to represent the StrongholdSeriesID

                                        ' Attach the new bucket to the bucketsList
                                        bucketsList.Add(
                                                        New UpchargeBucketStruc(
                                                            CInt(bucketLevel),
                                                            filters,
                                                            CSng(oDR.Item(1).ToString())
                                                            )
                                                        )

                                    End If
                                End If
                            End If

                        Next

                        ' The starting bucket has level 0, so any candidate passes the level test
                        ' against it.
                        bestBucket = New UpchargeBucketStruc()


                        ' Ties at the same level and percentage keep the bucket read first,
                        ' because the challenger must be strictly cheaper.
                        For Each challengingBucket In bucketsList
                            'We need to see if the current challeningBucket is better than what we found before by using SelectBestUpchargeBucket(bestBucket, challengingBucket)
                            'The function will return the best bucket
                            bestBucket = CType(Me.ApplySliderCustomDimensionsUpcharge_selectBestUpchargeBucket(oC, bestBucket, challengingBucket), UpchargeBucketStruc)
                        Next

                        ' Level 0 means no bucket was chosen, so the upcharge stays 0.
                        If (bestBucket.Level > 0) Then
                            percentageUpcharge = bestBucket.UpchargePercentage
                        End If
                    End If
                End If
            End If
            Return percentageUpcharge

        Catch ex As Exception

        End Try
        Return percentageUpcharge
    End Function

    ''' <summary>
    ''' A challenger never wins with a lower level. An unfiltered challenger can only replace an
    ''' unfiltered best: a higher level wins, and an equal level wins with a lower percentage. A
    ''' filtered best is never replaced by an unfiltered challenger. A filtered challenger replaces
    ''' an unfiltered best of equal level even at a higher percentage. For example, a level 3
    ''' filtered 12% bucket beats a level 3 unfiltered 10% one.
    ''' </summary>
    Private Function ApplySliderCustomDimensionsUpcharge_selectBestUpchargeBucket(ByVal oC As VSACommon, bucketToBeat As UpchargeBucketStruc, challengingBucket As UpchargeBucketStruc)
        Dim bestBucket As UpchargeBucketStruc = bucketToBeat
        If IsNothing(bestBucket) = True Then
            bestBucket = New UpchargeBucketStruc(0)
        End If

        Try
            If (challengingBucket.Level >= bucketToBeat.Level) Then ' Cannot do less specific bucket code here
                If (challengingBucket.BucketFilters = "") Then ' The challenging bucket did not have a filter
                    If (bucketToBeat.BucketFilters = "") Then ' The best bucket also did not have a filter - no conflict, apply simple rules
                        If (challengingBucket.Level > bucketToBeat.Level) Then ' The challenging level is higher than the bestbucket, so we have a winner
                            bestBucket = challengingBucket

                        ElseIf (bucketToBeat.Level = challengingBucket.Level) Then ' The levels are the same
                            If (challengingBucket.UpchargePercentage < bucketToBeat.UpchargePercentage) Then ' So using the same bucket, but the challenger has a lower upcharge than our current best bucket
                                bestBucket = challengingBucket
                            End If
                        End If
                    End If
                Else ' if the challenging bucket has a filter  We have to perform more logic...
                    ' The first test lets any filtered challenger beat an unfiltered best, since
                    ' the level check above already held.
                    If (bucketToBeat.BucketFilters = "") OrElse
                        (challengingBucket.Level > bucketToBeat.Level) OrElse
                        (bucketToBeat.Level = challengingBucket.Level AndAlso challengingBucket.UpchargePercentage < bucketToBeat.UpchargePercentage) Then
                        bestBucket = challengingBucket
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Return bestBucket
    End Function

    ''' <summary>
    ''' Adds a " Custom" price mod for each existing price mod that the attributes table marks as
    ''' upchargeable for a custom width ("W") or height ("H"). Window base price, Low E argon glass,
    ''' interior capping and brickmould are excluded.
    ''' </summary>
    Private Sub ApplySliderCustomDimensionsUpcharge_insertPriceMods(ByVal oC As VSACommon, ByVal percentageUpcharge As Single, ByVal customWidth As Boolean, ByVal customHeight As Boolean)
        Try
            Dim realPriceModsForUpcharge As String = "SELECT attr1, attrvalue FROM attributes where attr1 IN ("
            Dim existingCustomModifierCodes As New List(Of String)
            Dim strWindowSetIndicator As String

            ' Step 1
            ' Create a list of price mods which should not get upcharged, and can't get upcharged.
            ' This includes upgrades, so the Base Price, glass upgrade to low E argon, capping, and brickmould need to be skipped.  
            ' as decided in the scrum meeting 9/9/2015
            For Each oWin As Windowset In oC.WindowSets
                For Each oW As Window In oWin.Windows
                    ' SeqID is zero-based here, so SeqID 0 yields "Unit 1".
                    strWindowSetIndicator = "Unit " & (oW.SeqID + 1).ToString
                    If oW.ProductType = ProductTypes.Window Then
                        existingCustomModifierCodes.Add(strWindowSetIndicator & " Base Price")
                        existingCustomModifierCodes.Add(strWindowSetIndicator & " Low E Argon Glass")
                        existingCustomModifierCodes.Add(strWindowSetIndicator & " Interior Capping")
                        existingCustomModifierCodes.Add(strWindowSetIndicator & " Brickmould")
                    End If
                Next
            Next

            For Each oPM As clsNameValueVisible In oC.PricingModifiers

                ' Unit X XXXX is the naming convention for potential upcharge
                ' for each door in the group. Even though price mod name may 
                ' show "Unit X XXXX" on the screen, in the database, they are
                ' stored without the "Unit X" part of the string.

                ' Step 2
                ' Create a list of all existing Custom Price Mods based on Existing Price Mods
                ' We create the query to see if there are any real pricemods that need a custom pricemod created by searching the attributes
                If oPM.Name.StartsWith("Unit ") = True Then
                    ' "Unit 2 Sill Pan" becomes "2 Sill Pan", and everything up to the first space
                    ' is then dropped, leaving "Sill Pan", the name as stored in the table. Names
                    ' without the prefix are used whole. Single quotes are doubled for the SQL
                    ' literal.
                    realPriceModsForUpcharge = realPriceModsForUpcharge & "'" & oPM.Name.Replace("Unit ", "").Substring(oPM.Name.Replace("Unit ", "").IndexOf(" ") + 1).Replace("'", "''") & "',"
                Else
                    realPriceModsForUpcharge = realPriceModsForUpcharge & "'" & oPM.Name.Replace("'", "''") & "',"
                End If

            Next

            'close it off and get the attributes table to see if there are real price mods to upcharge
            realPriceModsForUpcharge = realPriceModsForUpcharge.Substring(0, realPriceModsForUpcharge.Length - 1)
            ' Group 469 rows pair a backend price mod name with a value listing the dimensions, W
            ' and/or H, that it is upcharged on for this product type.
            realPriceModsForUpcharge = realPriceModsForUpcharge & ") AND attr2 = '" + getGenericProductType(oC).ToUpper.Replace("'", "''") + "' AND groupID = 469"

            ' Step 3
            ' Loop through each LaminatedFixedGlass and MullionPriceMod on the door based upon size 
            ' to get a real PriceModName/PriceModvalue combo that matched the size range.  The PriceMod(s)
            ' returned by this query are the ones that will be upcharged for each door
            Dim oDA As New PKDataAccess(Me)
            Dim oDS As DataSet = oDA.ExecuteQuery(realPriceModsForUpcharge)
            Dim oDT As DataTable = Nothing
            If oDS IsNot Nothing AndAlso oDS.Tables.Count > 0 Then
                oDT = oDS.Tables(0)
                If oDT IsNot Nothing Then

                    ' Create a new pricmodlist so we don't step through pricemods we have already looped through
                    Dim newPriceModList As PricingModifierList = New PricingModifierList()

                    For Each oDR As DataRow In oDT.Rows

                        'This check is required because not all pricemods for a door can be custom upcharged on a slider
                        If (customWidth = True AndAlso oDR.Item(1).ToString.Contains("W")) OrElse (customHeight = True AndAlso oDR.Item(1).ToString.Contains("H")) Then

                            For Each oPriceMod As clsNameValueVisible In oC.PricingModifiers

                                ' This is the value we will update if we have to create a new
                                ' custom price mod
                                Dim realPriceModName As String = ""
                                Dim pModValue As Single = 0.0
                                Dim currentDiscountValue As Single = 0.0
                                Dim backendPriceModName As String = oPriceMod.Name

                                'Backend price mods have the facia "Unit X" removed, while the UI price mods include this string as part of the name
                                If oPriceMod.Name.StartsWith("Unit ") = True Then
                                    ' The same stripping as the query builder, so UI names line up
                                    ' with attr1.
                                    backendPriceModName = oPriceMod.Name.Replace("Unit ", "").Substring(oPriceMod.Name.Replace("Unit ", "").IndexOf(" ") + 1)
                                End If

                                If backendPriceModName = oDR.Item(0).ToString Then 'If the price mod name matches the one in the table then ge the price value before adding the upcharge.

                                    realPriceModName = oPriceMod.Name
                                    pModValue = oPriceMod.Value

                                    If existingCustomModifierCodes.Contains(realPriceModName) = False Then
                                        ' The discount is looked up by backend name plus "
                                        ' Discount". When none exists the discount stays 0.
                                        If oC.PricingModifiers(backendPriceModName & " Discount") Is Nothing = False Then 'Load any existing price mod discount amount if any
                                            currentDiscountValue = oC.PricingModifiers(backendPriceModName & " Discount").Value
                                        End If
                                    End If

                                End If


                                ' pModValue is nonzero only when this price mod matched the
                                ' current row, so unmatched price mods create nothing.
                                If backendPriceModName <> "" AndAlso pModValue <> 0 Then
                                    ' If there is a custom price mod that is a match
                                    ' for each price mod we may need to upcharge, create
                                    ' a new price mod
                                    Dim newCustomPriceMod As New clsNameValueVisible()

                                    'we don't do the up charge on the discount portion
                                    newCustomPriceMod.Name = realPriceModName & " Custom"
                                    ' The upcharge applies to the price after discount. A 200
                                    ' price mod with a -20 discount at 15% gives (200 - 20) × 0.15
                                    ' = 27.
                                    newCustomPriceMod.Value = CStr((pModValue + currentDiscountValue) * (percentageUpcharge / 100.0F))

                                    ' Add it to the list
                                    If CDbl(newCustomPriceMod.Value) <> 0 AndAlso existingCustomModifierCodes.Contains(realPriceModName) = False Then 'as of 11/23/2015 also only add it if it doesn't exist
                                        ' A row that matches the same price mod on several units
                                        ' yields one Custom mod per unit. They go into a separate
                                        ' list that is added only after the loops, so the new mods
                                        ' are never themselves upcharged within this pass.
                                        newPriceModList.Add(newCustomPriceMod)
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' Add every custom price mod we created to the
                    ' master price mod list
                    oC.PricingModifiers.AddRange(newPriceModList)

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Width and height are flagged independently, from any slider door.
    ''' </summary>
    Private Function IsSliderDimensionCustom(ByVal oC As VSACommon) As System.Drawing.PointF
        'This function determies if a sldier door width and height are custom based on the the width and height being less than a specific size based on family.
        Dim customFlags As PointF = New Drawing.PointF(0, 0)
        Try
            For Each oW As Window In oC.Windows
                If CSSharedFunctions.IsThisASliderDoor(oW) = True Then
                    ' Only answers below -1 mark a dimension as custom.
                    If CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Call Width") < -1 Then
                        customFlags.X = 1
                    End If
                    If CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Call Height") < -1 Then
                        customFlags.Y = 1
                    End If
                    'At the beginning, the call height/width were set to -2, now it is set to -1
                    Select Case oW.SeriesID
                        Case Series.French, Series.ContemporarySeries, Series.StyleC, Series.EverSeries
                            If oW.ProductType = ProductTypes.MainDoor Then
                                ' A main door of these series wider than 94.25 clears both flags,
                                ' including flags set by earlier doors. A later slider door can
                                ' set them again.
                                If CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Frame Width") > 94.25 Then
                                    customFlags.X = 0
                                    customFlags.Y = 0
                                End If
                            End If
                    End Select
                End If
            Next

        Catch ex As Exception
            ' Any failure reports neither dimension as custom, so no upcharge follows.
            customFlags.X = 0
            customFlags.Y = 0
        End Try

        Return customFlags
    End Function

    ''' <summary>
    ''' Each character of Code names an acceptable jamb option, and one match is enough. An empty
    ''' code returns False. "A" always passes, and "C" passes only for the Other (jamb extension)
    ''' answer. When the jamb question is missing, hidden or unanswered, only "A" can pass.
    ''' </summary>
    Private Function SliderCode_Validate_Jamb_depth(ByVal OC As VSACommon, ByVal Code As String) As Boolean
        'Added as part of the project NVSArevisionsv3.doc
        'Determine if the jamb depth drop down selection is valid or not based on codes passed in

        'Pricing.SliderCode_Validate_Jamb_depth

        Dim Return_Value As Boolean
        Dim tmpstr As String
        Dim iCntr As Integer
        Dim JambAnswer As String = ""
        Dim oWin As Window

        'Get the jamb siz from the main door
        oWin = GetSliderMainWindow(OC)
        ' Skipping price mods for an invalid jamb depth for slider causing discrepancy between ED & ICS
        If oWin IsNot Nothing AndAlso oWin.QuestionGroups.Item(qgFRAME) IsNot Nothing AndAlso
           oWin.QuestionGroups.Item(qgFRAME).Questions.Item(qFRAMEJAMBDEPTH) IsNot Nothing AndAlso
           oWin.QuestionGroups.Item(qgFRAME).Questions.Item(qFRAMEJAMBDEPTH).Visible = True AndAlso
           oWin.QuestionGroups.Item(qgFRAME).Questions.Item(qFRAMEJAMBDEPTH).CurrentAnswer IsNot Nothing Then
            ' The backend name must match the literal strings below exactly, including the inch
            ' marks and the text in parentheses.
            JambAnswer = oWin.QuestionGroups.Item(qgFRAME).Questions.Item(qFRAMEJAMBDEPTH).CurrentAnswer.BackendName
        End If

        Return_Value = False

        For iCntr = 0 To Len(Code) - 1
            ' Codes are upper-cased, so "a" and "c" work like "A" and "C".
            tmpstr = CStr(Code.Substring(iCntr, 1)).ToUpper
            Select Case tmpstr
                Case "3"
                    Select Case JambAnswer
                        Case "3 1/2"""
                            Return_Value = True
                    End Select
                Case "4"
                    Select Case JambAnswer
                        Case "4 5/8"" (Standard Jamb Width - No Extension)"
                            Return_Value = True
                    End Select
                Case "5"
                    Select Case JambAnswer
                        Case "5 1/2"" (Standard Jamb Width - No Extension)", "5 3/8"""
                            Return_Value = True
                    End Select
                Case "6"
                    Select Case JambAnswer
                        Case "6 5/8""", "6 5/8"" (Standard Jamb Width - No Extension)"
                            Return_Value = True
                    End Select
                Case "7"
                    Select Case JambAnswer
                        Case "7 1/2""", "7 1/4"" (Standard Jamb Width - No Extension)"
                            Return_Value = True
                    End Select
                Case "A"
                    Return_Value = True
                Case "C"
                    Select Case JambAnswer
                        Case "Other (Jamb Extension Included)"
                            Return_Value = True
                    End Select
            End Select
        Next

        SliderCode_Validate_Jamb_depth = Return_Value
    End Function

    ''' <summary>
    ''' True only when the application method and frame material match Application, and the overall
    ''' jamb depth fits SizeRange. It is False whenever the other jamb extension width question
    ''' exists but is hidden.
    ''' </summary>
    Private Function Slider_Validate_Extensions(ByVal oc As VSACommon, ByVal Application As String, ByVal SizeRange As String) As Boolean
        'Added as part of the project NVSArevisionsv3.doc
        'Validate that a price mod can be applied based on the Extension character, application method.

        'Pricing.Slider_Validate_Extensions

        Dim bApplicationMatch As Boolean, bValidJambSizeSelected As Boolean
        Dim bExtensionWidthvalid As Boolean
        Dim appValue As String = ""
        Dim frameMaterial As String = ""
        Dim MainDoor As Window

        MainDoor = GetSliderMainWindow(oc)

        Dim bCustomSize As Boolean = False

        Dim bOverallmeetsRequirement As Boolean = False

        If Not MainDoor Is Nothing Then

            If Not MainDoor.QuestionGroups(qgFRAME) Is Nothing Then

                'Determine frame and applciation met
                If Not MainDoor.QuestionGroups(qgFRAME).Questions("Interior Frame Material") Is Nothing Then
                    If Not MainDoor.QuestionGroups(qgFRAME).Questions("Interior Frame Material").CurrentAnswer Is Nothing Then
                        ' Only the first letter of the interior frame material is kept. A blank
                        ' value or "U" makes the application test fail.
                        frameMaterial = MainDoor.QuestionGroups(qgFRAME).Questions("Interior Frame Material").CurrentAnswer.BackendName.Substring(0, 1).ToUpper
                    End If
                End If

                If Not MainDoor.QuestionGroups(qgFRAME).Questions("Interior Jamb Extension Application Method") Is Nothing Then
                    If Not MainDoor.QuestionGroups(qgFRAME).Questions("Interior Jamb Extension Application Method").CurrentAnswer Is Nothing Then

                        'If they chose 5 then it must be a 3 or 4,  If 6 it must be a 3 or 4, if 7 it must be a 3 or 4
                        If MainDoor.QuestionGroups(qgFRAME).Questions("Interior Jamb Extension Application Method").CurrentAnswer.BackendName.Contains("3") = True Then
                            ' A backend name containing both "3" and "4" counts as "3".
                            appValue = "3"
                        ElseIf MainDoor.QuestionGroups(qgFRAME).Questions("Interior Jamb Extension Application Method").CurrentAnswer.BackendName.Contains("4") = True Then
                            appValue = "4"
                        Else
                            appValue = ""
                        End If
                    End If
                End If
            End If

            If appValue <> "" And frameMaterial <> "U" And frameMaterial <> "" Then
                ' Application "A" alone accepts any method. A code starting with "A" accepts any
                ' method with the frame material given by its last letter. Any other code must
                ' start with the method digit and end with the frame letter, so "4X" passes for
                ' method 4 with frame letter X.
                If Application = "A" Then
                    bApplicationMatch = True
                Else
                    'To find out if the Extension char is A then any app method passes
                    If Application.StartsWith("A") = True Then 'Start with A
                        If Application.EndsWith(frameMaterial) = True Then 'Find the right frame material
                            bApplicationMatch = True
                        End If
                    Else
                        If Application.StartsWith(appValue) = True Then 'Find teh right application
                            If Application.EndsWith(frameMaterial) = True Then 'Find the right frame material
                                bApplicationMatch = True
                            End If
                        End If
                    End If
                End If
            End If

            'DCXExtensionWidthvalid
            bCustomSize = False
            If Not MainDoor.QuestionGroups(qgFRAME).Questions("Other Jamb Extension Width") Is Nothing Then
                If MainDoor.QuestionGroups(qgFRAME).Questions("Other Jamb Extension Width").Visible = True Then
                    If Not MainDoor.QuestionGroups(qgFRAME).Questions("Other Jamb Extension Width").CurrentAnswer Is Nothing Then
                        If MainDoor.QuestionGroups(qgFRAME).Questions("Other Jamb Extension Width").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") = True Then
                            bCustomSize = True
                        End If
                    End If
                Else
                    ' A hidden extension width question marks the extension as bypassed, which
                    ' forces the result to False below.
                    bExtensionWidthvalid = True
                End If

            End If

            Dim x As Single
            Dim y As Single
            Dim myArr() As String
            Dim mySingle As Single

            If SizeRange.Contains("C") Then
                'Is a custom size (18 and a half) and will equal the overall jamb dimension
                If bCustomSize = True Then
                    ' A "C" range applies only when a custom extension width is chosen. "C18-20"
                    ' with a custom width and an overall depth of 18.5 passes.
                    SizeRange = SizeRange.Replace("C", "")
                    If SizeRange.Contains("-") Then
                        myArr = SizeRange.Split("-"c)
                        If myArr.Length >= 2 Then
                            x = 0
                            y = 0

                            x = Val(myArr(0).Replace("-", ""))
                            y = Val(myArr(1).Replace("-", ""))
                            If x <> 0 Or y <> 0 Then
                                mySingle = Me.GetSliderOverallJambDepth(MainDoor)
                                ' Bounds are inclusive. Val reads only the leading number of each
                                ' part, and a range whose bounds both read as 0 never matches.
                                If mySingle >= x And mySingle <= y Then
                                    bValidJambSizeSelected = True
                                End If
                            End If
                        End If
                    ElseIf Val(SizeRange) > 0 AndAlso Val(SizeRange) = Me.GetSliderOverallJambDepth(MainDoor) Then
                        'Otherwise see if the JambSize Answer translates to a number equal or between desired size range
                        bValidJambSizeSelected = True
                    End If
                Else
                    bValidJambSizeSelected = False
                End If

            ElseIf bCustomSize = True Then
                'If custom Size is selected then return false
                bValidJambSizeSelected = False
            ElseIf SizeRange.Contains("-") Then
                ' A range without "C" fails whenever a custom width is chosen. A single number
                ' must equal the overall jamb depth exactly.
                myArr = SizeRange.Split("-"c)
                If myArr.Length >= 2 Then
                    x = 0
                    y = 0


                    x = Val(myArr(0).Replace("-", ""))
                    y = Val(myArr(1).Replace("-", ""))
                    If x <> 0 Or y <> 0 Then
                        mySingle = Me.GetSliderOverallJambDepth(MainDoor)
                        If mySingle >= x And mySingle <= y Then
                            bValidJambSizeSelected = True
                        End If
                    End If
                End If
            ElseIf Val(SizeRange) > 0 AndAlso Val(SizeRange) = Me.GetSliderOverallJambDepth(MainDoor) Then
                'Otherwise see if the JambSize Answer translates to a number equal or between desired size range
                bValidJambSizeSelected = True
            End If
        End If

        If bApplicationMatch = True And bValidJambSizeSelected = True Then
            bOverallmeetsRequirement = True
        End If

        If bExtensionWidthvalid = True Then 'If the extension is by passed ie DCX current answer = 24 then return a false
            bOverallmeetsRequirement = False 'as of 10/10/2014
        End If

        Slider_Validate_Extensions = bOverallmeetsRequirement
    End Function

    Private Function Slider_Validate_Grills(ByVal oc As VSACommon, ByVal PaternID As Integer, ByVal GrillID As Integer) As Boolean
        'Added as part of the project NVSArevisionsv3.doc
        'Returns Ok if grills app and pattern match their corresponding ID,

        'Pricing.Slider_Validate_Grills

        Dim Return_value As Boolean


        Dim MainDoor As Window

        Return_value = False

        MainDoor = GetSliderMainWindow(oc)

        If Not MainDoor Is Nothing Then
            ' Both the main door's pattern ID and grille application ID must match. With no main
            ' door the result is False.
            If MainDoor.Grillepattern.GPI = PaternID AndAlso MainDoor.Grilleapp.GAI = GrillID Then
                Return_value = True
            End If
        End If


        Slider_Validate_Grills = Return_value

    End Function

End Class
