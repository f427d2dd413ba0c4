' Computes discount figures for pricing, either by reading a discount amount question on the
' order's windows or by choosing a discount bucket from the order's available discount infos. For
' buckets, buildEligibleBucketsList_Rough keeps the buckets of each discount whose name contains a
' given text. A kept bucket must match the product type from getGenericProductType, be in its date
' range, match the client, group region or region, and pass IsDiscountBucketApplicable for every
' window. selectBestBucket folds that list into one bucket. ApplyDiscountBucket and
' CalculateTransportDiscountBucket turn the chosen bucket's percent into an amount or transport
' value, swallowing exceptions so the result built so far is returned.
Imports System
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.Pricing
Imports ZALDETIA.CommonLibrary.NameValue
Imports System.Data.SqlClient
Imports System.Reflection.MethodInfo
Imports System.Collections.Generic
Imports ZALDETIA.DataServices

Partial Public Class Pricing
	Inherits GeneratedScript_Pricing

#Region "Question Names"

#End Region

#Region "Discount Calculation Functions"

#Region "Get Window Discounts (FZ Only)"

	''' <summary>
	''' Returns the first non-zero answer of the chosen discount amount question, in window order,
	''' for example 50 for windows answering 0, 50, 30. It returns 0 when the type has no mapping,
	''' the order or its windows are Nothing, or no window answers. Windows lacking the discounting
	''' group or question are skipped.
	''' </summary>
	Private Function GetWindowDiscountValueMonies(ByVal oC As VSACommon, ByVal DiscountType As WindowCustomDiscount) As Single
		Dim WRK As Single = 0
		Dim DiscountString As String = ""
		' Only these seven values map to a question; any other leaves DiscountString empty, which
		' the guard below turns into a 0 result.
		Select Case DiscountType
			Case WindowCustomDiscount.Booking
				DiscountString = qDISCOUNTING_BOOKING_AMOUNT
			Case WindowCustomDiscount.Flyer
				DiscountString = qDISCOUNTING_FLYER_AMOUNT
			Case WindowCustomDiscount.LowE
				DiscountString = qDISCOUNTING_LOWE_AMOUNT
			Case WindowCustomDiscount.Other
				DiscountString = qDISCOUNTING_OTHER_AMOUNT
			Case WindowCustomDiscount.projects
				DiscountString = qDISCOUNTING_PROJECTS_AMOUNT
			Case WindowCustomDiscount.Promo
				DiscountString = qDISCOUNTING_PROMOTIONAL_DISCOUNT_AMOUNT
			Case WindowCustomDiscount.showroom
				DiscountString = qDISCOUNTING_SHOWROOM_AMOUNT
		End Select

		If DiscountString <> "" AndAlso Not oC Is Nothing AndAlso Not oC.Windows Is Nothing Then
               For Each win As Window In CType(oC.Windows, ArrayList)
                   If Not win.QuestionGroups(qgDISCOUNTING) Is Nothing Then
                       If Not win.QuestionGroups(qgDISCOUNTING).Questions(DiscountString) Is Nothing AndAlso _
                         win.QuestionGroups(qgDISCOUNTING).Questions(DiscountString).CurrentFloatValue <> 0 Then
                           WRK = win.QuestionGroups(qgDISCOUNTING).Questions(DiscountString).CurrentFloatValue
                           Exit For
                       End If
                   End If
               Next
		End If
		Return WRK


       End Function

#End Region

#Region "Apply Discount by Buckets (FZ Only)"

	''' <summary>
	''' Finds the best bucket for DiscountName and prices it against itemPrice, or against the order
	''' total when itemPrice is 0. It records the amount on the order rounded to cents and, for two
	''' named discounts, writes the resulting percent back to a window question. The unrounded
	''' amount is returned; the result is 0 with no windows, no chosen bucket or an exception.
	''' </summary>
	Private Function ApplyDiscountBucket(ByVal oC As VSACommon, ByVal DiscountName As String, ByVal itemPrice As Single, ByVal addBaseDiscount As Boolean, ByVal roundingMethod As RoundingDirections) As Single
		Dim discountAmount As Single = 0
		Try
			If oC.Windows.Count > 0 Then
				' Uppercased because the list builder compares with Contains against uppercased
				' discount names.
				Dim eligibleBucketsList As List(Of BucketStruc) = buildEligibleBucketsList_Rough(oC, DiscountName.ToUpper)
				Dim bestDiscount As New BucketStruc

				For Each eligibleBucket As BucketStruc In eligibleBucketsList
					' Folds every eligible bucket into bestDiscount starting from a default
					' BucketStruc; NaN goes where the transport path passes the door count.
					bestDiscount = selectBestBucket(oC, bestDiscount, eligibleBucket, Single.NaN)
				Next

				' A Level of 0, as in the default struct, is treated as no bucket chosen, so
				' nothing is added.
				If bestDiscount.Level > 0 Then

					Dim priceToApplyDiscOff As Single = If(itemPrice = 0, GetTotalPrice(oC), itemPrice)  '0 original price passed in
					'With OL even on old buckets we stacked gross margin percent.
					If addBaseDiscount Then
						' The original percentage is added as a fraction while the bucket percent
						' is divided by 100: price 1000, original 0.05, bucket 10 gives 1000 ×
						' 0.15 = 150; without the base it is 100.
						discountAmount = priceToApplyDiscOff * (bestDiscount.OriginalDiscountPercentage + (bestDiscount.Bucket.DiscountPercent / 100))
					Else
						discountAmount = priceToApplyDiscOff * (bestDiscount.Bucket.DiscountPercent / 100)
					End If

					' The order gets the amount rounded to 0.01, but the function still returns
					' the unrounded discountAmount.
					oC.AddDiscount(DiscountName, Round(discountAmount, 0.01, RoundingDirections.Normal), False)

					'Add appropriate DiscountString to qDISCOUNTING Q Group
					Dim addedDiscountPercent As Single
					' Exact name match; other discount names add the amount but write no percent
					' question.
					Select Case DiscountName
						Case "Rona Additional Discount"
							If priceToApplyDiscOff > 0 Then
								' The percent is derived back from the amount, e.g. 150 / 1000 ×
								' 100 = 15.00; the guard above avoids dividing by a zero order
								' total.
								addedDiscountPercent = Round(discountAmount / priceToApplyDiscOff * 100, 0.01, RoundingDirections.Normal)
								SetWindowDiscountQuestionFloatValue(oC, qDISCOUNTING_RONA_ADD_DISCOUNT, addedDiscountPercent, True)
							End If
						Case "Promotional Discount"
							If priceToApplyDiscOff > 0 Then
								addedDiscountPercent = Round(discountAmount / priceToApplyDiscOff * 100, 0.01, RoundingDirections.Normal)
								SetWindowDiscountQuestionFloatValue(oC, qDISCOUNTING_PROMOTIONAL_DISCOUNT_PRCT, addedDiscountPercent, True)
							End If
					End Select
				End If
			End If
		Catch ex As Exception
		End Try

		Return discountAmount

	End Function

#End Region

#Region "Transport Discount Buckets (FZ Only)"

       ''' <summary>
       ''' Returns a name/value pair that stays "Transport Discount" with 0 unless a door bucket,
       ''' the Declite rule or the promo rule changes it. As side effects it sets oC.IsDoor and, for
       ''' door orders, oC.LineItemExtraField4.
       ''' </summary>
       Private Function CalculateTransportDiscountBucket(ByVal oC As VSACommon, ByVal itemPrice As Single) As ZALDETIA.CommonLibrary.NameValue.clsNameValue
           Dim itemDiscount As New ZALDETIA.CommonLibrary.NameValue.clsNameValue("Transport Discount", 0)

           Try
               ' Reset first so a value left by an earlier call does not carry over; it turns True
               ' at the first complete-unit window of one of the listed sliding or hinged door
               ' types.
               oC.IsDoor = False

               For Each oWin As Window In CType(oC.Windows, ArrayList)
                   If CSSharedFunctions.GetAnswerBackendName(oWin, "Unit Type", "Unit Type") = "COMPLETE UNIT" Then
                       Select Case oWin.ProductType
                           Case ProductTypes.Slider, ProductTypes.SlidingGlassDoor, ProductTypes.Patio, _
                                ProductTypes.ProjectFixedPanel, ProductTypes.ProjectPatio, ProductTypes.ProjectSlider
                               oC.IsDoor = True
                               Exit For

                           Case ProductTypes.SingleHingedDoor, ProductTypes.StationaryHinged, ProductTypes.MultipleHingedDoor
                               oC.IsDoor = True
                               Exit For
                       End Select
                   End If
               Next

               ' Counted before the door check because the Declite rule below also uses it for
               ' non-door orders.
               Dim numberOfDoors As Integer = GetOrderNumberOfDoors(oC)
               If oC.Windows.Count > 0 AndAlso oC.IsDoor Then
                   Dim eligibleBucketsList As List(Of BucketStruc) = buildEligibleBucketsList_Rough(oC, "TRANSPORT DISCOUNT")

                   ' Set for hinge door orders that are economy doors or have any window in the
                   ' "ON" or "QC" commodity stock program; when set, the list is emptied so no
                   ' transport bucket can be chosen.
                   Dim bIsAnOFONStockProgramDoor As Boolean = False
                   If CSSharedFunctions.IsThisAHingeDoor(oC) Then
					If CSSharedFunctions.isThisAHingeEconomyDoor(oC) Then
						bIsAnOFONStockProgramDoor = True
                       End If
                       For Each oWin As Window In CType(oC.Windows, ArrayList)
                           If CSSharedFunctions.isCommodityStockProgram(oWin, "ON") Then
                               bIsAnOFONStockProgramDoor = True
                           End If
						If CSSharedFunctions.isCommodityStockProgram(oWin, "QC") Then
							bIsAnOFONStockProgramDoor = True
						End If
                       Next
				End If
				If bIsAnOFONStockProgramDoor Then
					eligibleBucketsList = New List(Of BucketStruc)
				End If

				'below list would ideally only have 1 row
				If CSSharedFunctions.IsDev(ParadigmPlusAppConfig, UserObject) OrElse eligibleBucketsList.Count = 1 OrElse (LibraryObject.Quote.PONumber IsNot Nothing AndAlso LibraryObject.Quote.PONumber.Trim <> "") Then
					' Reached only in dev, with exactly one eligible bucket, or when the quote has
					' a non-blank PO number; otherwise the value stays 0.
					Dim bestDiscount As New BucketStruc

					For Each eligibleBucket As BucketStruc In eligibleBucketsList
                           ' The door count is passed so selectBestBucket can weigh buckets
                           ' against it.
                           bestDiscount = selectBestBucket(oC, bestDiscount, eligibleBucket, numberOfDoors)
                       Next
                       If bestDiscount.Level > 0 Then
                           ' Keeps the value of the last "General Discount" entry on the order, or
                           ' 0 when there is none.
                           Dim nGen0DollarAdditionalDiscountAmountFZ As Double = 0
                           For Each oDiscount As ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible In oC.Discounts
                               If oDiscount.Name = "General Discount" Then
                                   nGen0DollarAdditionalDiscountAmountFZ = oDiscount.Value
                               End If
                           Next
                           Dim itemPriceExDiscount As Single
                           itemPriceExDiscount = If(itemPrice = 0, GetTotalPrice(oC), itemPrice)

                           ' General discount as a fraction of the price, to four places. Example:
                           ' 100 off 1000 gives 0.1, so a 21 percent bucket yields 21 × 0.9 /
                           ' 0.525 = 36.
                           Dim generalDiscountPct As Double = Round(nGen0DollarAdditionalDiscountAmountFZ / itemPriceExDiscount, 0.0001, RoundingDirections.Normal)
                           itemDiscount.Name = bestDiscount.DiscountName
                           itemDiscount.Value = bestDiscount.Bucket.DiscountPercent * (1.0# - (generalDiscountPct)) / 0.525 'updated value of puc_TransportDiscountZeroPercentFZ as per CT-818
                       End If
                   End If
                   ' Stored only for door orders that have windows.
                   oC.LineItemExtraField4 = numberOfDoors
               End If

               ' Overrides any bucket value, whether or not the order was a door order: 75 with at
               ' least one door, 0 with none.
               If IsThisADeclite(oC) Then
                   If numberOfDoors = 0 Then
                       itemDiscount.Value = 0
                   Else
                       itemDiscount.Value = 75
                   End If
               End If

           Catch ex As Exception
           End Try

           ' Outside the Try, so it also applies after an exception: price book 8 with promo plus
           ' forces 0.
           If m_iPriceBookID = 8 AndAlso isPromoPlus(oC) Then
               itemDiscount.Value = 0
           End If

           Return itemDiscount

       End Function

       ''' <summary>
       ''' Returns buckets, tagged with a match rank, whose discount name contains discountName. The
       ''' list is empty when the client integration ID is blank. On an exception, buckets already
       ''' added are kept.
       ''' </summary>
       Private Function buildEligibleBucketsList_Rough(ByVal oC As WeltaRia.VSACommon, ByVal discountName As String) As List(Of BucketStruc)
           Dim applicableBuckets As New List(Of BucketStruc)

           Dim clientIntegrationID As String
           Dim clientRegion As String
           Dim genericProductType As String

           Try

               clientIntegrationID = GetClientIntegrationID(oC).ToUpper
               If Not clientIntegrationID = "" Then
                   Dim clientGroupRegion As String = GetClientGroupRegionInfo(oC).ToUpper
                   clientRegion = CSSharedFunctions.GetClientRegion(oC.Windows(0)) 'get from 1st window but at window level.
                   genericProductType = getGenericProductType(oC).ToUpper

                   For Each oCurrentDiscount As ZALDETIA.CommonLibrary.DiscountInfo In oC.AvailableDiscountInfos
                       If oCurrentDiscount.Name.ToUpper.Contains(discountName) Then
                           If Not oCurrentDiscount.Buckets Is Nothing Then
                               For Each oBucket As ZALDETIA.CommonLibrary.DiscountBucket In oCurrentDiscount.Buckets
                                   ' Bucket names are read as product type, client or region
                                   ' token, and product line separated by spaces. These
                                   ' replacements close the gaps in "REGION [X] [Y]" so that part
                                   ' stays one token.
                                   Dim bucketName As String = oBucket.Name.ToUpper().Replace("REGION [", "REGION[").Replace("] [", "][").Trim
                                   Dim nameParts As String() = bucketName.Split(" "c)
                                   If nameParts.Length > 1 Then
                                       If nameParts(1) IsNot Nothing Then
                                           ' Accepts the product type in either of the first two
                                           ' positions by swapping, e.g. "ALL HINGED X" becomes
                                           ' "HINGED ALL X".
                                           If nameParts(1) = genericProductType Then
                                               Dim wrk As String = nameParts(1)
                                               nameParts(1) = nameParts(0)
                                               nameParts(0) = wrk
                                           End If
                                       End If
                                   End If
                                   If nameParts.Length > 0 AndAlso nameParts(0) IsNot Nothing AndAlso nameParts(0).Contains(genericProductType) Then

                                       ' A date equal to Nothing leaves that side open; both
                                       ' bounds include today.
                                       If oBucket.StartDate = Nothing OrElse oBucket.StartDate <= Today Then
                                           If oBucket.EndDate = Nothing OrElse oBucket.EndDate >= Today Then

                                               '2 = region, 1 = everybody, 0 = none (probably not an option as its comign from Discount Buckets GTM)
                                               Dim integrationFlag As Integer = 0
                                               ' The second token ranks the match: 4 for the exact
                                               ' client integration ID, 3 for the client group
                                               ' region, 2 for a bracketed region with spaces
                                               ' removed (region "North West" matches
                                               ' "[NORTHWEST]"), 1 for blank or ALL.
                                               Dim tempGpo As String = If(nameParts.Length > 1 AndAlso nameParts(1) IsNot Nothing, nameParts(1), "")
                                               If tempGpo = clientIntegrationID Then
                                                   integrationFlag = 4
                                               ElseIf Not clientGroupRegion = "" AndAlso tempGpo = clientGroupRegion Then
                                                   integrationFlag = 3
                                               ElseIf tempGpo.Contains("[" & clientRegion.ToUpper.Replace(" ", "") & "]") Then
                                                   integrationFlag = 2
                                               ElseIf tempGpo = "" OrElse tempGpo = "ALL" Then
                                                   integrationFlag = 1
                                               End If

                                               If integrationFlag > 0 Then
                                                   Dim prodLine As String = If(nameParts.Length > 2, nameParts(2), "")

                                                   'Test if all the windows are eligible for this discount
                                                   Dim bucketApplicable As Boolean = True
                                                   ' One failing window for this product line drops the
                                                   ' whole bucket.
                                                   For Each oWin As Window In oC.Windows
                                                       If Not IsDiscountBucketApplicable(oWin, prodLine, False) Then
                                                           bucketApplicable = False
                                                           Exit For
                                                       End If
                                                   Next

                                                   If bucketApplicable Then
                                                       applicableBuckets.Add(New BucketStruc(oCurrentDiscount.Name, integrationFlag, oBucket, prodLine, oCurrentDiscount.Value))
                                                   End If
                                               End If
                                           End If
                                       End If
                                   End If
                               Next
                           End If
                       End If
                   Next
               End If
           Catch ex As Exception
           End Try

           Return applicableBuckets

       End Function

       ''' <summary>
       ''' Maps the order's windows to SLIDER, TOPLITE or HINGED. The first window that is not a
       ''' "DIRECT" type decides, and every such type other than sliding becomes HINGED. TOPLITE
       ''' results only when the last window scanned is "DIRECT" and none before decided. With no
       ''' window sets, or on an exception before a match, the result is "" or whatever was last
       ''' assigned.
       ''' </summary>
       Private Function getGenericProductType(ByVal oC As VSACommon) As String
           Dim windowProductType As String = ""

           Try
               For Each oWinSet As WindowSet In oC.WindowSets
                   ' The inner loop walks oC.Windows rather than oWinSet, so each window set
                   ' repeats the same scan and reaches the same result.
                   For Each oWin As Window In oC.Windows
                       windowProductType = oWin.BaseProductType.ToString
                       If windowProductType.ToUpper.Contains("SLIDING") Then
                           windowProductType = "SLIDER"
                           Exit For
                       ElseIf windowProductType.ToUpper.Contains("DIRECT") Then
                           windowProductType = "TOPLITE"
                       ElseIf oWin.SeriesID = 20 Then
                           windowProductType = "HINGED"
                           Exit For
                       Else
                           'For hinge doors and windows we only want the text HINGED
                           windowProductType = "HINGED"
                           Exit For
                       End If
                   Next
               Next
           Catch ex As Exception
           End Try

           Return windowProductType

       End Function

#End Region

#End Region

End Class
