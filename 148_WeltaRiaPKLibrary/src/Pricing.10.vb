' Holds pricing helpers for a partial Pricing class built on GeneratedScript_Pricing, all reading
' the quote through a ParadigmPlus.VSACommon and its Windows, QuestionGroups and PricingModifiers.
' selectBestBucket compares a current best discount bucket with a challenger, so feeding its
' result back in as bucketToBeat folds a list of candidates down to one winner.
' ApplyPickUPDiscount relies on IsQuoteShippingMethod_PICKUP and then sets both a discount line
' and a window discount question. The client lookups join group and region strings taken from the
' first window. The rest price shaped grilles from a fixed table, look up sidelite glass inserts
' against the price book in m_iPriceBookID, and flag preferred, special-order, commodity, promo
' and low-definition quotes.
Imports System.Data.OleDb
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports WeltaRia.CSSystem.Constants
Imports WeltaRia.DataAccess
Imports WeltaRia.ErrorReporting
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Window

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing


#Region "Constant"
#End Region
    Private Function selectBestBucket(ByVal oC As ParadigmPlus.VSACommon, ByVal bucketToBeat As BucketStruc, ByVal challengingBucket As BucketStruc,
                             Optional ByVal itemQuantity As Single = Single.NaN)

        Dim theBestBucketSoFar As BucketStruc = bucketToBeat

        If IsNothing(theBestBucketSoFar) Then theBestBucketSoFar = New BucketStruc(0, Nothing)
        Try
            ' A NaN quantity skips the range test. Otherwise the quantity must fall inside the
            ' challenger's inclusive Low/High thresholds. For example, with thresholds 10 to 49, a
            ' quantity of 50 rejects the challenger and the incumbent is kept.
            If Single.IsNaN(itemQuantity) OrElse
               (itemQuantity >= challengingBucket.Bucket.LowThreshold _
                    AndAlso
                itemQuantity <= challengingBucket.Bucket.HighThreshold) Then
                ' A challenger at a lower level than the incumbent can never win, whatever its
                ' filters or discount.
                If challengingBucket.Level >= bucketToBeat.Level Then
                    Dim bucketMatched As Boolean = False
                    Dim matchingFiltersOK As Boolean = False


                    '---> bucketToBeat and challengingBucket both have no match on custom filters
                    If challengingBucket.BucketFilters = "" Then
                        ' When neither bucket has filters, the challenger wins on a higher level,
                        ' or on an equal level with a strictly greater discount. A tie on discount
                        ' keeps the incumbent. An unfiltered challenger never displaces a filtered
                        ' incumbent, because this branch only acts when the incumbent has no
                        ' filters either.
                        If bucketToBeat.BucketFilters = "" Then
                            If challengingBucket.Level > bucketToBeat.Level OrElse
                               (bucketToBeat.Level = challengingBucket.Level AndAlso
                                challengingBucket.Bucket.DiscountPercent >
                                bucketToBeat.Bucket.DiscountPercent) Then

                                theBestBucketSoFar = challengingBucket
                            End If
                        End If

                    Else
                        '---> challengingBucket with match on custom filters, and bucketToBeat with no match on custom filters
                        '     or challengingBucket with match on higher levels of custom filters
                        '     or they have the same match level but challengingBucket has a greater discount
                        If bucketToBeat.BucketFilters = "" OrElse
                           challengingBucket.Level > bucketToBeat.Level OrElse
                              (bucketToBeat.Level = challengingBucket.Level AndAlso
                                challengingBucket.Bucket.DiscountPercent >
                                bucketToBeat.Bucket.DiscountPercent) Then

                            theBestBucketSoFar = challengingBucket
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        ' Any exception inside the comparison is swallowed, so the method returns whatever winner
        ' had been chosen before the failure.
        Return theBestBucketSoFar
    End Function
    Private Sub ApplyPickUPDiscount(ByVal oC As ParadigmPlus.VSACommon, ByVal DoorSubTotal As Single, ByVal generalDiscountRatio As Single)

        ' For example, a general discount ratio of 0.9 gives (1 - 0.9) * 123 = 12.3. This amount
        ' is the ceiling for the pickup discount below, and it is not rounded.
        Dim missedDiscountAmount As Single = (1 - generalDiscountRatio) * 123

        ' Parts and declites skip the whole step: no discount line is added and the pickup
        ' question is left untouched.
        If IsThisAPart(oC) = False AndAlso IsThisADeclite(oC) = False Then

            If IsQuoteShippingMethod_PICKUP(oC) Then

                Const thePickUpDiscountPercentage As Double = 0.03

                ' The discount is the smaller of 3% of the subtotal and the ceiling. With a
                ' ceiling of 12.3, a subtotal of 500 gives 15, so 12.3 is used. A subtotal of 300
                ' gives 9.00, rounded to the nearest cent.
                If thePickUpDiscountPercentage * DoorSubTotal > missedDiscountAmount Then
                    oC.AddDiscount("PICKUP DISCOUNT", missedDiscountAmount, True)
                Else
                    oC.AddDiscount("PICKUP DISCOUNT", Round(DoorSubTotal * thePickUpDiscountPercentage, 0.01, RoundingDirections.Nearest), True)
                End If

                ' The question records 3 (the percentage) even when the ceiling limited the actual
                ' amount.
                SetWindowDiscountQuestionFloatValue(oC, qDISCOUNTING_PICKUP_DISCOUNT, 3, True)

            Else

                ' Non-pickup quotes explicitly reset the pickup question to 0, so a quote that
                ' stops being a pickup loses the flag on the next run.
                SetWindowDiscountQuestionFloatValue(oC, qDISCOUNTING_PICKUP_DISCOUNT, 0, True)

            End If

        End If
    End Sub

    Public Function IsQuoteShippingMethod_PICKUP(ByVal oCommon As ParadigmPlus.VSACommon) As Boolean

        Dim bIsPickupDoor As Boolean = False

        ' The quote header XML gives the starting value. The library object's shipping ID below
        ' can override it but never clears it.
        Dim sShippingMethod As String =
            GetXMLNodeInnerStringFromQuoteHeader(oCommon, "QuoteHeaderData/QuoteHeader/shippingmethod")

        '---> get the shipping info from the library object
        If oCommon.LibraryObject IsNot Nothing AndAlso oCommon.LibraryObject.Quote IsNot Nothing Then
            If oCommon.LibraryObject.Quote.ShippingMethodID.ToString() <> "" Then
                ' A fixed shipping-method identifier, or an ID whose text is literally "PICK UP"
                ' in any case, forces the pickup text.
                If oCommon.LibraryObject.Quote.ShippingMethodID.ToString() = "35255880-6095-4127-a72c-d4bbe706f83c" Then
                    sShippingMethod = "PICK UP"
                End If
                If oCommon.LibraryObject.Quote.ShippingMethodID.ToString().ToUpper() = "PICK UP" Then
                    sShippingMethod = "PICK UP"
                End If
            End If
        End If

        ' The match is a case-insensitive substring test, so a value such as "Customer Pick Up"
        ' also counts as pickup.
        If sShippingMethod.ToUpper().Contains("PICK UP") Then

            bIsPickupDoor = True

        End If

        Return bIsPickupDoor
    End Function
    Private Function GetClientIntegrationID(ByVal oC As ParadigmPlus.VSACommon) As String

        ' Returns an empty string rather than Nothing whenever the client or its integration ID is
        ' missing.
        Dim clientID As String = ""

        If oC IsNot Nothing AndAlso
           oC.clientInfo IsNot Nothing AndAlso
           oC.clientInfo.IntegrationID IsNot Nothing Then

            clientID = oC.clientInfo.IntegrationID

        End If

        Return clientID
    End Function
    Private Function GetClientRegion(ByVal oc As ParadigmPlus.VSACommon, ByVal clientID As String) As String

        Dim Region As String = ""

        ' The region comes from the shared helper applied to the first window; the clientID
        ' argument plays no part in the result.
        If oc IsNot Nothing AndAlso
           oc.Windows(0) IsNot Nothing Then

            Region = CSSharedFunctions.GetClientRegion(oc.Windows(0))

        End If

        Return Region
    End Function
    Private Function GetClientRegion_OLD(ByVal oc As ParadigmPlus.VSACommon, ByVal clientID As String) As String

        Dim bClientExistsInBucketsDB As Boolean = False
        Dim Region As String = ""

        ' Fallback chain: the database shipping state first, then the shipping-info state, then
        ' the client extra field. Each later source is consulted only while the region is still
        ' empty or all spaces.
        If oc IsNot Nothing AndAlso
             oc.clientInfo IsNot Nothing AndAlso
             oc.clientInfo.DatabaseShippingInfo IsNot Nothing AndAlso
             oc.clientInfo.DatabaseShippingInfo.State IsNot Nothing Then
            Region = oc.clientInfo.DatabaseShippingInfo.State
        End If
        If Region.Replace(" ", "") = "" AndAlso
             oc IsNot Nothing AndAlso
           oc.clientInfo IsNot Nothing AndAlso
           oc.clientInfo.ShippingInfo IsNot Nothing AndAlso
           oc.clientInfo.ShippingInfo.State IsNot Nothing Then

            Region = oc.clientInfo.ShippingInfo.State

        End If
        If Region.Replace(" ", "") = "" AndAlso
            oc IsNot Nothing AndAlso
           oc.clientInfo IsNot Nothing Then

            ' A failing extra-field read is swallowed and leaves the region empty.
            Try
                If oc.clientInfo.ExtraField(MODELARBOR_INFO_EXTRAFIELD_STATE) IsNot Nothing Then

                    Region = oc.clientInfo.ExtraField(MODELARBOR_INFO_EXTRAFIELD_STATE).ToString

                End If
            Catch ex As Exception

            End Try

        End If

        ' The result is upper-cased so callers compare regions without regard to case.
        Return Region.ToUpper

    End Function

    Private Function GetClientGroupRegionInfo(ByVal oC As ParadigmPlus.VSACommon) As String

        Dim sGroup As String = ""

        ' Client info must exist even though the group itself is read from the first window;
        ' without it the result is empty.
        If oC IsNot Nothing AndAlso
           oC.clientInfo IsNot Nothing Then

            If oC.Windows(0) IsNot Nothing Then

                sGroup = CSSharedFunctions.GetClientGroup(oC.Windows(0))

            End If

            ' The region is appended only when a group was found, giving "GROUP-REGION"
            ' upper-cased. For example, group "Dealer" and region "on" give "DEALER-ON". An empty
            ' region still leaves the trailing dash.
            If sGroup <> "" Then

                sGroup = sGroup & "-" & GetClientRegion(oC, GetClientIntegrationID(oC))

            End If

        End If

        Return sGroup.ToUpper
    End Function
    Private Function GetClientGroup(ByVal oC As ParadigmPlus.VSACommon) As String

        Dim sGroup As String = ""

        If oC IsNot Nothing AndAlso
          oC.Windows(0) IsNot Nothing Then
            ' Unlike GetClientGroupRegionInfo, this result is returned without upper-casing.
            sGroup = CSSharedFunctions.GetClientGroup(oC.Windows(0))
        End If

        Return sGroup

    End Function
    Private Function FindPriceModIndex(ByVal oc As ParadigmPlus.VSACommon, ByVal sPriceModName As String,
                                       Optional ByVal Startindex As Integer = 0) As Integer
        '-----------------------------------------
        'NOT USED
        '----------------------
        Dim iRes As Integer = -1
        Dim i As Integer = 0
        ' A nonzero start index is treated as a previous hit, so the search resumes just after it.
        If Startindex <> 0 Then Startindex += 1 'Begin search at the next index
        Dim j As Integer = 0
        ' A modifier matches if its name equals the wanted name, or if it reads "UNIT n NAME" for
        ' any n from 1 to the window count, ignoring case. For example, "Freight" matches "Unit 2
        ' Freight" when there are at least two windows. The result is -1 when nothing matches.
        For i = Startindex To oc.PricingModifiers.Count - 1
            If oc.PricingModifiers.Item(i).Name.ToUpper = sPriceModName.ToUpper Then
                iRes = i
                ' Setting the counters past their bounds ends both loops once Next increments
                ' them, acting as an early exit.
                i = oc.PricingModifiers.Count
            Else
                For j = 1 To oc.Windows.Count
                    If oc.PricingModifiers.Item(i).Name.ToUpper = "UNIT " & j.ToString & " " & sPriceModName.ToUpper Then
                        iRes = i
                        j = oc.Windows.Count + 1
                        i = oc.PricingModifiers.Count
                    End If
                Next
            End If


        Next

        Return iRes
    End Function
    Private Function GetShapedTransomGrillePrice(ByVal oW As ParadigmPlus.Window) As Single
        'Shape: Full Radius, Partial Radius, Arch Top, Rake Back Arch Top  
        Const iPrice As Single = 999998
        Dim cGrilleAbbreviation As Integer = 0
        Dim cGrilleColor As Integer = 0
        Dim cHubType As String = ""
        Dim iNumOfSpokes As Integer = 0
        Dim iNumOfRadBars As Integer = 0
        Dim GPI As Integer = 0
        Dim GAI As Integer = 0
        Dim cRectPattern As String = ""
        If oW Is Nothing Then
            Return iPrice
        End If
        Dim sGrilleColor As String = ""
        If oW.Grilleapp IsNot Nothing AndAlso
            oW.Grilleapp.Questions("Grille Color") IsNot Nothing AndAlso
            oW.Grilleapp.Questions("Grille Color").CurrentAnswer IsNot Nothing Then
            sGrilleColor = oW.Grilleapp.Questions("Grille Color").CurrentAnswerBackendName
        End If
        ' Only White (100) affects prices below. Muntin or Yuma (GAI 1 or 2) prices apply to white
        ' grilles only, while Georgian (GAI 4 or 8) prices ignore colour.
        Select Case sGrilleColor
            Case "White"
                cGrilleColor = 100
            Case "Tan"
                cGrilleColor = 200
            Case "kaki"
                cGrilleColor = 300
            Case "Brass"
                cGrilleColor = 400
            Case "Pewter"
                cGrilleColor = 500
        End Select
        If oW.Grilleapp IsNot Nothing Then GAI = oW.Grilleapp.GAI
        If oW.Grillepattern IsNot Nothing Then GPI = oW.Grillepattern.GPI
        ' Each glass overwrites the pattern values, so only the last glass in the collection
        ' decides the result. Val turns a non-numeric answer into 0.
        For Each g As ParadigmPlus.Glass In oW.glass
            cHubType = GetPatternValue(g, "Hub Type")
            iNumOfRadBars = Val(GetPatternValue(g, "Number of Radius Bars"))
            iNumOfSpokes = Val(GetPatternValue(g, "Number of Spokes"))
            cRectPattern = GetPatternValue(g, "Lower Rectangle Pattern")
        Next
        Select Case oW.Shape
            ' The three arch shapes share one table. The hub type must match "Open Hub" or "Closed
            ' Hub" exactly, including case.
            Case WindowTypes.Arch, WindowTypes.ArchTop, WindowTypes.RakeBackArch '---> Full Radius, Arch Top, Rake Back Arch Top
                '*****************************************************************************************
                '---> Full Radius
                If iNumOfSpokes = 3 And iNumOfRadBars = 0 Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 122
                        Case 1 '---> Muntin Bars/Yuma Square
                            ' A non-white GAI 1 answer falls out of this Select. No later
                            ' spoke/bar combination can match, so the sentinel is returned. For
                            ' example, an arch with 3 spokes, 1 bar, Open Hub, GAI 1 gives 152 in
                            ' White but 999998 in Tan.
                            If cGrilleColor = 100 Then
                                Return 91
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 91
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 5 And iNumOfRadBars = 0 Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 146
                        Case 1 '---> Muntin Bars/Yuma Square
                            If cGrilleColor = 100 Then
                                Return 112
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 112
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 3 And iNumOfRadBars = 1 And cHubType = "Open Hub" Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 195
                        Case 1 '---> Muntin Bars/Yuma Square
                            If cGrilleColor = 100 Then
                                Return 152
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 152
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 3 And iNumOfRadBars = 1 And cHubType = "Closed Hub" Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 231
                        Case 1 '---> Muntin Bars/Yuma Square
                            If cGrilleColor = 100 Then
                                Return 183
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 183
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 3 And iNumOfRadBars = 2 And cHubType = "Closed Hub" Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 432
                        Case 1 '---> Muntin Bars/Yuma Square
                            If cGrilleColor = 100 Then
                                Return 347
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 347
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 5 And iNumOfRadBars = 1 And cHubType = "Open Hub" Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 219
                        Case 1 '---> Muntin Bars/Yuma Square
                            If cGrilleColor = 100 Then
                                Return 172
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 172
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 5 And iNumOfRadBars = 1 And cHubType = "Closed Hub" Then  'Full Radius
                    Select Case GAI
                        Case 4, 8 '---> Georgian
                            Return 283
                        Case 1 '---> Muntin Bars/Yuma Square
                            If cGrilleColor = 100 Then
                                Return 230
                            End If
                        Case 2
                            If cGrilleColor = 100 Then
                                Return 230
                            End If
                        Case Else

                    End Select
                End If
                If iNumOfSpokes = 5 And iNumOfRadBars = 2 And cHubType = "Open Hub" Then  'Full Radius
                    ' The five-spoke, two-bar prices apply only to the Arch shape; ArchTop and
                    ' RakeBackArch fall through to the sentinel.
                    If oW.Shape = WindowTypes.Arch Then
                        Select Case GAI
                            Case 4, 8 '---> Georgian
                                Return 459
                            Case 1 '---> Muntin Bars/Yuma Square
                                If cGrilleColor = 100 Then
                                    Return 369
                                End If
                            Case 2
                                If cGrilleColor = 100 Then
                                    Return 369
                                End If
                            Case Else

                        End Select
                    End If
                End If
                If iNumOfSpokes = 5 And iNumOfRadBars = 2 And cHubType = "Closed Hub" Then  'Full Radius
                    If oW.Shape = WindowTypes.Arch Then
                        Select Case GAI
                            Case 4, 8 '---> Georgian
                                Return 523
                            Case 1 '---> Muntin Bars/Yuma Square
                                If cGrilleColor = 100 Then
                                    Return 427
                                End If
                            Case 2
                                If cGrilleColor = 100 Then
                                    Return 427
                                End If
                            Case Else

                        End Select
                    End If
                End If
                '*****************************************************************************************
            Case WindowTypes.PartialRadius '---> Partial Radius
                ' Partial-radius prices require the lower rectangle pattern to be "NO" after
                ' upper-casing and removing spaces; any other answer returns the sentinel.
                If cRectPattern.ToUpper.Replace(" ", "") = "NO" Then
                    If iNumOfSpokes = 3 And iNumOfRadBars = 1 And cHubType = "Open Hub" Then
                        Select Case GAI
                            Case 4, 8 '---> Georgian
                                Return 276
                            Case 1 '---> Muntin Bars/Yuma Square
                                If cGrilleColor = 100 Then
                                    Return 233
                                End If
                            Case 2
                                If cGrilleColor = 100 Then
                                    Return 233
                                End If
                            Case Else

                        End Select
                    End If
                    If iNumOfSpokes = 3 And iNumOfRadBars = 1 And cHubType = "Closed Hub" Then
                        Select Case GAI
                            Case 4, 8 '---> Georgian
                                Return 443
                            Case 1 '---> Muntin Bars/Yuma Square
                                If cGrilleColor = 100 Then
                                    Return 264
                                End If
                            Case 2
                                If cGrilleColor = 100 Then
                                    Return 264
                                End If
                            Case Else

                        End Select
                    End If
                    If iNumOfSpokes = 5 And iNumOfRadBars = 1 And cHubType = "Open Hub" Then
                        Select Case GAI
                            Case 4, 8 '---> Georgian
                                Return 390
                            Case 1 '---> Muntin Bars/Yuma Square
                                If cGrilleColor = 100 Then
                                    Return 343
                                End If
                            Case 2
                                If cGrilleColor = 100 Then
                                    Return 343
                                End If
                            Case Else

                        End Select
                    End If
                    If iNumOfSpokes = 5 And iNumOfRadBars = 1 And cHubType = "Closed Hub" Then
                        Select Case GAI
                            Case 4, 8 '---> Georgian
                                Return 453
                            Case 1 '---> Muntin Bars/Yuma Square
                                If cGrilleColor = 100 Then
                                    Return 401
                                End If
                            Case 2
                                If cGrilleColor = 100 Then
                                    Return 401
                                End If
                            Case Else


                        End Select
                    End If
                End If
        End Select
        Return iPrice
    End Function

#Region "Spec Priced Window Routines"
    Private Function GetTotalPrice(ByVal oC As ParadigmPlus.VSACommon) As Single
        Dim i As Integer
        Dim res As Single
        For i = 0 To oC.PricingModifiers.Count - 1
            ' Sums every modifier value except one named exactly "Custom Base Price"
            ' (case-sensitive). For example, modifiers of 100, 20 and a custom base of 500 total
            ' 120.
            If oC.PricingModifiers.Item(i).Name <> "Custom Base Price" Then
                res = res + CSng(oC.PricingModifiers.Item(i).Value)
            End If
        Next

        Return res
    End Function
    Private Function GetSideliteGlassInsertPrice(ByVal oWindow As ParadigmPlus.Window) As Single

        Dim oQGSidelite As ParadigmPlus.QuestionGroup = oWindow.QuestionGroups(qgSIDELITEPANEL)
        Dim cAnswerBackendName As String = ""
        If oQGSidelite IsNot Nothing Then

            Dim oQSideliteGlassFamily As ParadigmPlus.Question = oQGSidelite.Questions(qSIDELITEGLASSFAMILY)
            If oQSideliteGlassFamily IsNot Nothing AndAlso
               oQSideliteGlassFamily.CurrentAnswer IsNot Nothing Then
                ' The family maps to a lookup table name by the first substring that matches,
                ' checked in this order. Masonite and Specialty share the same table.
                If oQSideliteGlassFamily.CurrentAnswerBackendName.Contains("Novatech") Then
                    cAnswerBackendName = "NovatechGlassInsert"
                ElseIf oQSideliteGlassFamily.CurrentAnswerBackendName.Contains("Trimlite") Then
                    cAnswerBackendName = "TrimliteGlassInsert"
                ElseIf oQSideliteGlassFamily.CurrentAnswerBackendName.Contains("Masonite") Then
                    cAnswerBackendName = "SpecialtyGlassInsert"
                ElseIf oQSideliteGlassFamily.CurrentAnswerBackendName.Contains("Specialty") Then
                    cAnswerBackendName = "SpecialtyGlassInsert"
                ElseIf oQSideliteGlassFamily.CurrentAnswerBackendName.Contains("Vitre-Art") Then
                    cAnswerBackendName = "VitreArtGlassInsert"
                ElseIf oQSideliteGlassFamily.CurrentAnswerBackendName.Contains("Verre") Then
                    cAnswerBackendName = "VerreSelectGlassInsert"
                End If
                If Len(cAnswerBackendName) > 0 Then
                    Dim oQGlassSizeDDL, oQGlassSizeDDL2, oQSideliteGlassSize, oQSideliteGlassCaming As ParadigmPlus.Question
                    oQGlassSizeDDL2 = Nothing
                    oQSideliteGlassSize = Nothing
                    ' The size-name question is the first visible question whose display name
                    ' contains "Name". When none is visible, no lookup happens and 0 is returned.
                    For Each oQGlassSizeDDL In oQGSidelite.Questions
                        If oQGlassSizeDDL.DisplayName.Contains("Name") AndAlso oQGlassSizeDDL.Visible Then
                            oQGlassSizeDDL2 = oQGlassSizeDDL
                            Exit For
                        End If
                    Next
                    oQSideliteGlassSize = oQGSidelite.Questions(qSIDELITEGLASSSIZE)
                    oQSideliteGlassCaming = oQGSidelite.Questions(qSIDELITEGLASSCAMING)
                    If oQGlassSizeDDL2 IsNot Nothing AndAlso
                       oQSideliteGlassSize IsNot Nothing AndAlso
                       oQSideliteGlassCaming IsNot Nothing AndAlso
                       oQGlassSizeDDL2.Visible AndAlso oQSideliteGlassSize.Visible AndAlso
                       oQSideliteGlassCaming.Visible Then
                        Dim cKey As String
                        Dim cValue As String
                        ' Normally the key is "name||caming" and the value is the size. For the
                        ' Specialty table the key is "size||name" and the value is the caming. For
                        ' example, name A, caming B and size C give key "A||B" with value "C", or
                        ' key "C||A" with value "B" for Specialty.
                        cKey = oQGlassSizeDDL2.CurrentAnswerBackendName & "||" & oQSideliteGlassCaming.CurrentAnswerBackendName
                        cValue = oQSideliteGlassSize.CurrentAnswerBackendName
                        If cAnswerBackendName = "SpecialtyGlassInsert" Then
                            cKey = oQSideliteGlassSize.CurrentAnswerBackendName & "||" & oQGlassSizeDDL2.CurrentAnswerBackendName
                            cValue = oQSideliteGlassCaming.CurrentAnswerBackendName
                        End If
                        ' The price comes from the attribute table for the current price book held
                        ' in m_iPriceBookID.
                        Return DataAccess.LookupPricingAttr(cAnswerBackendName, "0", cKey, cValue, m_iPriceBookID)
                    End If
                End If
            End If
        End If
        ' Returns 0 when the glass family is unknown or unanswered, or when any of the three
        ' questions is missing or hidden.
        Return 0
    End Function
    Private Function IsPreferedSelection(ByVal oW As ParadigmPlus.Window) As Boolean
        Dim bRes As Boolean = False
        Dim cGlassLookupCode As String = ""
        Dim cGlassLookupCodeNoPanel As String = ""
        Dim cGlassLookupCodequickship As String = ""
        If (Not oW.QuestionGroups(qgDOORPANEL) Is Nothing) AndAlso
           (Not oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) Is Nothing) AndAlso
           ((oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName <> "Unanswered") _
            And (oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName <> "No Glass")) Then

            ' A quick-ship glass family marks the unit preferred at once, with no table lookup.
            If oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName.ToUpper.Contains("QUICK SHIP") Then
                bRes = True
            Else
                cGlassLookupCode = GenerateGlassLookupCode(oW, True)
            End If

        End If


        If (Not oW.QuestionGroups(qgSIDELITEPANEL) Is Nothing) AndAlso
           (Not oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing) AndAlso
           ((oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName <> "Unanswered") _
            And (oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName <> "No Glass")) Then

            If oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName.ToUpper.Contains("QUICK SHIP") Then
                bRes = True
            Else
                ' When both the door and the sidelite have glass, the sidelite's lookup code
                ' replaces the door's, so only one code is queried.
                cGlassLookupCode = GenerateGlassLookupCode(oW, True)
            End If

        End If

        If cGlassLookupCode <> "" Then
            ' Single quotes in the code are doubled before the code is placed in the SQL text. The
            ' group ID comes from the price-book table helper.
            Dim sLocation_ As String = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = " + RunGlassPricingGetTableByPriceBook(oW) +
                " and Attr1 = '" & cGlassLookupCode.Replace("'", "''") & "'"
            Try
                Dim dtTemp_ As DataTable = Nothing
                FillAttributeDataset(sLocation_, dtTemp_)

                ' Any returned row makes the selection preferred. A query error is swallowed and
                ' leaves the earlier result unchanged.
                If Not dtTemp_ Is Nothing Then
                    For Each oRow As DataRow In dtTemp_.Rows
                        bRes = True
                    Next
                End If
            Catch ex As Exception

            End Try

        End If

        Return bRes
    End Function

    Private Function IsPreferedSelection_AnyUnit(ByVal oc As ParadigmPlus.VSACommon) As Boolean
        Dim bRes As Boolean = False

        ' Stops at the first preferred window, so later windows are not queried.
        For Each oW As ParadigmPlus.Window In oc.Windows
            If IsPreferedSelection(oW) Then
                bRes = True
            End If
            If bRes Then Exit For
        Next

        Return bRes
    End Function
    Private Function isSpecialOrder(ByVal oc As ParadigmPlus.VSACommon) As Boolean
        Dim bRet As Boolean = False

        ' True when any window has a visible unit-type question answered "Special Order". The loop
        ' visits every window and never resets the flag to False.
        For Each oW As ParadigmPlus.Window In oc.Windows
            If oW.QuestionGroups("Unit Type") IsNot Nothing AndAlso
               oW.QuestionGroups("Unit Type").Questions(qUNITTYPE_COMMODITYDOOR) IsNot Nothing Then
                Dim oQ As ParadigmPlus.Question = oW.QuestionGroups("Unit Type").Questions(qUNITTYPE_COMMODITYDOOR)
                If oQ.Visible AndAlso oQ.CurrentAnswer IsNot Nothing AndAlso
                   oQ.CurrentAnswer.BackendName = "Special Order" Then
                    bRet = True
                End If
            End If
        Next

        Return bRet
    End Function
    Private Function isCommodity(ByVal oc As ParadigmPlus.VSACommon) As Boolean
        Dim bRet As Boolean = False

        For Each oW As ParadigmPlus.Window In oc.Windows
            If oW.QuestionGroups("Unit Type") IsNot Nothing AndAlso
               oW.QuestionGroups("Unit Type").Questions(qUNITTYPE_COMMODITYDOOR) IsNot Nothing Then
                Dim oQ As ParadigmPlus.Question = oW.QuestionGroups("Unit Type").Questions(qUNITTYPE_COMMODITYDOOR)
                ' The answer's backend name is compared with the same constant that serves as the
                ' question key.
                If oQ.Visible AndAlso oQ.CurrentAnswer IsNot Nothing AndAlso
                   oQ.CurrentAnswer.BackendName = qUNITTYPE_COMMODITYDOOR Then
                    bRet = True
                End If
            End If
        Next

        Return bRet
    End Function
    Private Function isPromoPlus(ByVal oc As ParadigmPlus.VSACommon) As Boolean
        Dim bRet As Boolean = False

        For Each oW As ParadigmPlus.Window In oc.Windows
            If oW.QuestionGroups("Unit Type") IsNot Nothing AndAlso
               oW.QuestionGroups("Unit Type").Questions(qUNITTYPE_COMMODITYDOOR) IsNot Nothing Then
                Dim oQ As ParadigmPlus.Question = oW.QuestionGroups("Unit Type").Questions(qUNITTYPE_COMMODITYDOOR)
                If oQ.Visible AndAlso oQ.CurrentAnswer IsNot Nothing AndAlso
                   oQ.CurrentAnswer.BackendName = "Promo Plus" Then
                    bRet = True
                End If
            End If
        Next

        Return bRet
    End Function
    Private Function isLowDef(ByVal oc As ParadigmPlus.VSACommon)
        Dim bRet As Boolean = False
        ' Spaces are removed and case is ignored before the test. For example, the series "Low
        ' Definition Plus" returns True.
        If oc.Series.ToUpper.Replace(" ", "").Contains("LOWDEFINITION") Then
            Return True
        End If
        Return bRet
    End Function
#End Region

End Class
