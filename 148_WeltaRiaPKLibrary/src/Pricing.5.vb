' Prices custom transom and sidelite glass and works out slab and declite discount figures for a
' window and its parent common object. The two glass pricers map the chosen glass family answer to
' a family prefix, query the attributes table for rows keyed by that prefix and the chosen glass,
' and take the price from the row whose attr2–attr3 range contains the scaled area. The multiplier
' methods find a named DiscountInfo, keep only buckets that pass isBucketDateValid and
' CanApplyGenericBucket, and turn the largest DiscountPercent into a factor such as 0.85.
' GetDecliteDiscount instead returns a raw percent from buckets whose name carries a code after a
' pipe, checked by GetDecliteDiscount_Validate_Code against the glass code and family answers.
' Every discount method except GetDecliteDiscount returns its neutral value (1 or 0) for SeriesID
' 20.
Imports System.Collections.Generic
Imports WeltaRia

Imports ZALDETIA.CommonLibrary

Partial Class Pricing
    Inherits GeneratedScript_Pricing

#Region "Custom Functions"

    ''' <summary>
    ''' Returns the transom glass price for oW, or 0 when the area is not positive, the door panel
    ''' group or family question is absent, the family is not one of the six listed, or no attribute
    ''' row's range contains the area.
    ''' </summary>
    Private Function RunGlassPricingCustomTransom(ByVal oW As Window) As Double
        Dim mNum As Double = GetWindowArea(oW)
        ' Area is scaled by 1/144 but not rounded here, unlike the sidelite pricer, so a
        ' GetWindowArea of 360 gives 2.5 and that exact value is tested against the row ranges.
        If mNum > 0 Then mNum = mNum / 144
        Dim sQ As String
        Dim dt As DataTable
        Dim row As DataRow
        Dim glastemp As String
        Dim disregard As Boolean
        Dim price As Double = 0
        Dim glassfamily As String
        Dim glassname As String
        Dim strtemp As String
        Dim glassstrength As String
        Dim glasstype As String
        strtemp = ""
        glassfamily = ""
        glassname = ""
        glasstype = ""
        If mNum > 0 AndAlso Not oW.QuestionGroups(qgDOORPANEL) Is Nothing AndAlso Not oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) Is Nothing Then
            'DH 477, FR 478 DB 479

            glassstrength = GetTransomGlassStrength(oW)
            ' The strength adds a suffix to the attr1 key: TEMPERED gives "::Y", any other
            ' non-empty value gives "::N", and an empty strength adds nothing, so only rows keyed
            ' without a suffix can match.
            If glassstrength = "" Then
                glasstype = ""
            ElseIf glassstrength = "TEMPERED" Then
                glasstype = "::Y"
            Else
                glasstype = "::N"
            End If

            ' The shape picks the attributes groupID that the query filters on; Triangle and every
            ' unlisted shape share the same group.
            Select Case oW.Shape
                Case WindowTypes.DoorHalf
                    glastemp = "477"
                Case WindowTypes.FrenchHalf
                    glastemp = "478"
                Case WindowTypes.DoubleHung
                    glastemp = "476"
                Case WindowTypes.Triangle
                    glastemp = "479"
                Case Else
                    glastemp = "479"
            End Select
            ' Each recognised family sets both the question to read the specific glass from and
            ' the prefix stored in attr1; any other family leaves glassname empty and the method
            ' returns 0.
            Select Case oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName
                Case "Novatech Complete Line Glass"
                    glassname = qDOORPANELGLASSNOVATECH
                    glassfamily = "Novatech"
                Case "Specialty Complete Line Glass"
                    glassname = qDOORPANELGLASSSPECIALTY
                    glassfamily = "Specialty"
                Case "Verre Complete Line Select"
                    glassname = qDOORPANELGLASSVERRESELECT
                    glassfamily = "Verre Select"
                Case "Vitre-Art Complete Line Glass"
                    glassname = qDOORPANELGLASSVITREART
                    glassfamily = "Vitreart"
                Case "ODL Complete Line Glass"
                    glassname = qDOORPANELGLASSODL
                    glassfamily = "ODL"
                Case "Trimlite Complete Line Glass"
                    glassname = qDOORPANELGLASSTRIMLITE
                    glassfamily = "Trimlite"
                    ' Trimlite raises the area to at least 3 before the range test and before a
                    ' per-unit multiply, so a 1.2 area is priced as 3.
                    If mNum < 3 Then mNum = 3
            End Select

            If glassname <> "" AndAlso Not oW.QuestionGroups(qgDOORPANEL).Questions(glassname) Is Nothing Then
                ' Builds a key such as "Novatech::<glass answer>::Y"; single quotes in the glass
                ' answer are doubled so they stay inside the SQL literal, and a Nothing answer
                ' becomes an empty string.
                sQ = "Select attrvalue,flddesc,attr2,attr3 from attributes where groupID  = " & glastemp & " and attr1 = '" & glassfamily & "::" & If(oW.QuestionGroups(qgDOORPANEL).Questions(glassname).CurrentAnswerBackendName, "").Replace("'", "''") & glasstype & "'"
                Try
                    dt = Nothing
                    Call FillAttributeDataset(sQ, dt)
                    disregard = False

                    If Not dt Is Nothing Then
                        For Each row In dt.Rows
                            ' Val reads only a leading number with a period as decimal mark, so
                            ' commas are swapped first: "2,5" becomes "2.5" and parses as 2.5
                            ' instead of 2.
                            If Val(row(2).ToString.Replace(",", ".")) <= mNum AndAlso Val(row(3).ToString.Replace(",", ".")) >= mNum Then
                                ' Rows whose flddesc is "X" (spaces and case ignored) hold a rate
                                ' per area unit: area 2.5 with attrvalue 12 gives 30; any other
                                ' row holds a flat price.
                                If row(1).ToString.Replace(" ", "").ToUpper = "X" Then
                                    ' The price is overwritten for each matching row, so when
                                    ' ranges overlap the last matching row in the table wins.
                                    price = mNum * (Val(row(0).ToString.Replace(",", ".")))
                                Else
                                    price = Val(row(0).ToString.Replace(",", "."))
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        ' Any exception from the query or parsing is caught and the price keeps whatever value it
        ' had reached, 0 if no row had matched yet.
        Return price
    End Function
    ''' <summary>
    ''' Returns the sidelite glass price for oW from attribute group 474, following the same lookup
    ''' as the transom pricer but with no strength suffix and a rounded-up area.
    ''' </summary>
    Private Function RunGlassPricingCustomSidelite(ByVal oW As Window) As Double
        Dim mNum As Double = GetWindowArea(oW)
        ' The scaled area is rounded up to a whole number, so an area of 300 gives 2.08 and then
        ' 3; the range tests and the per-unit multiply use that whole number.
        If mNum > 0 Then mNum = System.Decimal.Ceiling(mNum / 144)
        Dim sQ As String
        Dim dt As DataTable
        Dim row As DataRow
        Dim glasstemp As String
        Dim glastemp As String
        Dim disregard As Boolean
        Dim price As Double = 0
        Dim glassfamily As String
        Dim glassname As String
        Dim strtemp As String
        strtemp = ""
        glassfamily = ""
        glassname = ""

        If mNum > 0 AndAlso Not oW.QuestionGroups(qgSIDELITEPANEL) Is Nothing AndAlso Not oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
            'GD 474

            Select Case oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName
                ' The family prefixes here must match the attr1 values stored under group 474, and
                ' they are not all spelled the same as the transom prefixes (the Vitre-Art one has
                ' a space here).
                Case "Novatech Complete Line Glass"
                    glassname = qSIDELITEGLASSNOVATECH
                    glassfamily = "Novatech"
                Case "Specialty Complete Line Glass"
                    glassname = qSIDELITEGLASSSPECIALTY
                    glassfamily = "Specialty"
                Case "Verre Complete Line Select"
                    glassname = qSIDELITEGLASSVERRESELECT
                    glassfamily = "Verre Select"
                Case "Vitre-Art Complete Line Glass"
                    glassname = qSIDELITEGLASSVITREART
                    glassfamily = "Vitre art"
                Case "ODL Complete Line Glass"
                    glassname = qSIDELITEGLASSODL
                    glassfamily = "ODL"
                Case "Trimlite Complete Line Glass"
                    glassname = qSIDELITEGLASSTRIMLITE
                    glassfamily = "Trimlite"
            End Select

            If glassname <> "" AndAlso Not oW.QuestionGroups(qgSIDELITEPANEL).Questions(glassname) Is Nothing Then
                sQ = "Select attrvalue,flddesc,attr2,attr3 from attributes where groupID  = 474 and attr1 = '" & glassfamily & "::" & If(oW.QuestionGroups(qgSIDELITEPANEL).Questions(glassname).CurrentAnswerBackendName, "").Replace("'", "''") & "'"
                Try
                    dt = Nothing
                    Call FillAttributeDataset(sQ, dt)
                    disregard = False

                    If Not dt Is Nothing Then
                        For Each row In dt.Rows
                            ' Same Val parsing and range test as the transom pricer; with
                            ' overlapping ranges the last matching row decides the price.
                            If Val(row(2).ToString.Replace(",", ".")) <= mNum AndAlso Val(row(3).ToString.Replace(",", ".")) >= mNum Then
                                If row(1).ToString.Replace(" ", "").ToUpper = "X" Then
                                    price = mNum * (Val(row(0).ToString.Replace(",", ".")))
                                    ' Only per-unit rows get the fixed 38 added: area 3 at rate 20
                                    ' gives 60 + 38 = 98, while a flat-price row is returned
                                    ' unchanged.
                                    price += 38 ' bevel cost
                                Else
                                    price = Val(row(0).ToString.Replace(",", "."))
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        ' Exceptions inside the lookup are caught, leaving the price at 0 or at the last value set
        ' before the failure.
        Return price
    End Function
    ''' <summary>
    ''' True only when the "Unit Type" group exists, has the "Operation / Venting" question, and
    ''' that answer's backend name is exactly "Transom"; a missing group or question gives False.
    ''' </summary>
    Private Function IsTransom(ByVal window As Window) As Boolean
        Dim bTransom As Boolean = False
        If window.QuestionGroups("Unit Type") IsNot Nothing Then
            If window.QuestionGroups("Unit Type").Questions("Operation / Venting") IsNot Nothing Then
                If window.QuestionGroups("Unit Type").Questions("Operation / Venting").CurrentAnswerBackendName = "Transom" Then
                    bTransom = True
                End If
            End If
        End If
        Return bTransom
    End Function
    ''' <summary>
    ''' True when at least one window in oC has SeriesID 20; the loop does not stop early, and a
    ''' Nothing oC or an empty Windows collection gives False.
    ''' </summary>
    Private Function IsThisADeclite(ByVal oC As VSACommon) As Boolean
        Dim ThisIsDeclite As Boolean = False
        If Not oC Is Nothing Then
            For Each w As Window In oC.Windows
                If w.SeriesID = 20 Then 'SERIES G
                    ThisIsDeclite = True
                End If
            Next
        End If
        Return ThisIsDeclite
    End Function
    ''' <summary>
    ''' True when at least one window in oC has ProductType Part; a Nothing oC or no windows gives
    ''' False.
    ''' </summary>
    Private Function IsThisAPart(ByVal oC As VSACommon) As Boolean
        Dim ThisIsPart As Boolean = False
        If Not oC Is Nothing Then
            For Each w As Window In oC.Windows
                If w.ProductType = ProductTypes.Part Then
                    ThisIsPart = True
                End If
            Next
        End If
        Return ThisIsPart
    End Function
    ''' <summary>
    ''' All checks must pass: the product type is Sidelite, the "Direct Set Sidelite Options" answer
    ''' is "PVC Direct Set", and the "Call Width" backend name exists and contains "16.".
    ''' </summary>
    Private Function IsFullSideliteWithFixedSizeDecorativeGlass(ByVal oW As WeltaRia.Window) As Boolean
        Dim thisIsFullSidelite As Boolean = False

        If Not oW Is Nothing Then
            If oW.ProductType = ProductTypes.Sidelite Then
                ' first see if this is a complete sidelite unit
                If Not oW.QuestionGroups("Unit Type") Is Nothing Then
                    If Not oW.QuestionGroups("Unit Type").Questions("Direct Set Sidelite Options") Is Nothing Then
                        Dim ThisIsDirectSet As String = oW.QuestionGroups("Unit Type").Questions("Direct Set Sidelite Options").CurrentAnswerBackendName
                        If ThisIsDirectSet = "PVC Direct Set" Then
                            If Not oW.Dimensions("Call Width") Is Nothing AndAlso Not oW.Dimensions("Call Width").CurrentAnswerBackendName Is Nothing Then
                                ' This is a substring test, so any width whose backend name
                                ' contains "16.", such as "16.25", counts.
                                If oW.Dimensions("Call Width").CurrentAnswerBackendName.Contains("16.") Then
                                    thisIsFullSidelite = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return thisIsFullSidelite
    End Function
    ''' <summary>
    ''' Returns a factor of 1 minus the slab discount percent divided by 100, looked up by a bucket
    ''' name built from the panel kind and call height; 1 is returned when no positive discount is
    ''' found or for SeriesID 20.
    ''' </summary>
    Private Function GetSlabBasePriceMultiplier(ByVal ow As WeltaRia.Window, ByVal common As WeltaRia.VSACommon) As Single
        Dim myBucket As ZALDETIA.CommonLibrary.DiscountBucket
        Dim SlabBucket As String = ""
        Dim SlabSize As String = ""
        Dim SlabDiscountBucketName As String = ""
        Dim ThisMultiplier As Single = 1 ' base Multiplier
        If Not ow.SeriesID = 20 Then ' Series G
            '-----------------   get slab base price multiplier   ---------------
            If CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Call Height") > 0 Then
                ' Quotes and spaces are removed from the displayed height so it can form part of a
                ' bucket name: a display of 80 " becomes 80, giving "DOORPANELSLAB 80 DISCOUNT".
                SlabSize = CSSharedFunctions.GetDimensionAnswerDisplayValue(ow, "Call Height")
                SlabSize = SlabSize.Replace("""", "").Replace(" ", "")
            Else
                ' A height that is not positive is looked up under the CUSTOM size.
                SlabSize = "CUSTOM"
            End If

            ' ProductType is compared with the literal 39 rather than an enum member; that value
            ' selects the SIDELITE bucket and every other type uses DOORPANEL.
            If ow.ProductType <> 39 Then ' Not Full Side Lite 
                SlabBucket = "DOORPANEL"
            Else
                SlabBucket = "SIDELITE"
            End If
            SlabDiscountBucketName = SlabBucket & "SLAB " & SlabSize & " DISCOUNT"
            myBucket = Nothing

            myBucket = GetDiscountBucketGeneric(SlabDiscountBucketName, common)

            If Not myBucket Is Nothing Then
                If myBucket.DiscountPercent > 0 Then
                    ' A 15 percent bucket gives 1 - 0.15 = 0.85; a zero or negative percent leaves
                    ' the factor at 1.
                    ThisMultiplier = 1 - (myBucket.DiscountPercent / 100)
                End If
            End If
        End If
        Return ThisMultiplier
    End Function

#End Region

#Region "Custom Declite Pricing"

    ''' <summary>
    ''' Returns a price factor from the "BASEPRICE DISCOUNT" discount info, keeping only buckets
    ''' that are date-valid and apply to this client and window, and using the largest percent among
    ''' them.
    ''' </summary>
    Private Function GetBasePriceMultiplier(ByVal ow As WeltaRia.Window, ByVal common As WeltaRia.VSACommon) As Single

        Dim _bucketSet As String = "BASEPRICE DISCOUNT"
        Dim ThisMultiplier As Single = 1 'make your best effort to initilize thisMultiplier out of the gate

        If Not ow.SeriesID = 20 Then ' Series G
            '------------set the discount pharse from the AvailableDiscountInfo.Buckets .Name
            Dim discountGotten As ZALDETIA.CommonLibrary.DiscountInfo = Nothing
            ' Matches the discount info name without regard to case and takes the first match
            ' only.
            For Each thisdiscount As CommonLibrary.DiscountInfo In common.AvailableDiscountInfos
                If thisdiscount.Name.ToUpper = _bucketSet.ToUpper Then
                    discountGotten = thisdiscount
                    Exit For
                End If
            Next
            'if say  there were no Discounts returned
            Dim DeclitePercentageBucket As ZALDETIA.CommonLibrary.DiscountBucket = Nothing
            If Not discountGotten Is Nothing Then
                Dim vaildBuckets As New Generic.List(Of CommonLibrary.DiscountBucket)

                '--TRANSLATE all the discount.DiscountBuckets list(of ) into vaildBuckets
                '--so we can range test - validate the Effective to, from
                If discountGotten.Buckets.Count > 0 Then
                    For Each amybucket As CommonLibrary.DiscountBucket In discountGotten.Buckets
                        ' Buckets must pass the date check first; only those then go through
                        ' CanApplyGenericBucket, which calls client lookups.
                        If isBucketDateValid(amybucket) Then

                            '--buckets are also used to apply to a group of discounts, 
                            '--and if this bucket's code is in that group than add it to the vaildBuckets List 
                            If CanApplyGenericBucket(amybucket.Name, ow) = True Then
                                vaildBuckets.Add(amybucket)
                            End If
                        End If
                    Next
                End If


                '--if there were 1 or more than find those with qualified tests,...such as pergroup,per size

                If vaildBuckets.Count > 0 Then
                    'if only one bucket just skip all
                    If vaildBuckets.Count = 1 Then
                        ' With one valid bucket it is used directly; the loop below would pick the
                        ' same bucket, so both paths give the same result.
                        DeclitePercentageBucket = vaildBuckets(0)
                    Else
                        'find the ones that pass for width and height so far and...
                        'hold on to the one that gives the best discount for now....
                        For Each validB As CommonLibrary.DiscountBucket In vaildBuckets
                            If DeclitePercentageBucket Is Nothing Then
                                DeclitePercentageBucket = validB
                            Else
                                ' The comparison is strict, so among buckets with equal percents
                                ' the first one in list order is kept.
                                If validB.DiscountPercent > DeclitePercentageBucket.DiscountPercent Then
                                    DeclitePercentageBucket = validB
                                End If
                            End If
                        Next
                    End If


                End If '--if vaildBuckets.Count > 0 then
            End If '--if Not discountGotten Is Nothing then

            If Not DeclitePercentageBucket Is Nothing Then
                If DeclitePercentageBucket.DiscountPercent > 0 Then
                    ' A bucket with percent 20 gives 0.8; no info, no valid bucket or a
                    ' non-positive percent leaves the factor at 1.
                    ThisMultiplier = 1 - (DeclitePercentageBucket.DiscountPercent / 100)
                End If
            End If
        End If

        Return ThisMultiplier
    End Function

    ''' <summary>
    ''' Decides whether a bucket applies to the window's client by reading space-separated tokens in
    ''' the upper-cased bucket name.
    ''' </summary>
    Private Function CanApplyGenericBucket(ByVal abucketCode As String, ByVal ow As Window) As Boolean
        ' Requires ParentCommon to be a VSACommon, since DirectCast throws on any other type.
        Dim common As VSACommon = DirectCast(ow.ParentCommon, VSACommon)
        Dim _bucketcode As String = abucketCode.ToUpper()
        Dim _bucketChunks() As String = _bucketcode.Split(New [Char]() {" "c})
        Dim clientIntegrationID As String = ""
        Dim clientGroup As String = ""
        Dim clientRegion As String = ""
        Dim clientIntegrationCode As String = ""
        Dim clientGroupCode As String = ""
        Dim clientRegionCode As String = ""
        Dim clientRegionGroupCode As String = ""
        Dim TestCode As String = ""

        Dim ApplyBucket As Boolean = True
        ' Tokens without a C:, G:, R: or GR: prefix are joined with "|" into this list and checked
        ' together after the loop.
        Dim CodeListToTest As String = "" 'REMEMBER TO PIPPE THESE SO THEY CAN BE SEEN AS ONE.


        clientIntegrationID = GetClientIntegrationID(common)
        clientGroup = GetClientGroup(common)
        clientRegion = GetClientRegion(common, clientIntegrationID)

        clientIntegrationCode = "C:" & clientIntegrationID

        clientGroupCode = "G:" & clientGroup

        clientRegionCode = "R:" & clientRegion

        clientRegionGroupCode = "GR:" & clientGroup & "-" & clientRegion

        ' Every prefixed token must equal the client's matching code, and a bare prefix with no
        ' value rejects the bucket; the first mismatch stops the loop with False.
        For Each TestCode In _bucketChunks
            If TestCode <> " " Then

                If TestCode.StartsWith("C:") Then
                    ' Tokens are upper-cased but the client codes are not, so this comparison is
                    ' case-sensitive against the values the client lookups return.
                    If TestCode = clientIntegrationCode And Not (TestCode = "C:") Then

                    Else
                        ApplyBucket = False
                        Exit For
                    End If


                ElseIf TestCode.StartsWith("G:") Then
                    If TestCode = clientGroupCode And Not (TestCode = "G:") Then

                    Else
                        ApplyBucket = False
                        Exit For
                    End If
                ElseIf TestCode.StartsWith("R:") Then
                    If TestCode = clientRegionCode And Not (TestCode = "R:") Then

                    Else
                        ApplyBucket = False
                        Exit For
                    End If
                ElseIf TestCode.StartsWith("GR:") Then
                    If TestCode = clientRegionGroupCode And Not (TestCode = "GR:") Then

                    Else
                        ApplyBucket = False
                        Exit For
                    End If

                Else

                    If TestCode <> " " Then
                        If CodeListToTest.Length > 0 Then
                            CodeListToTest = CodeListToTest & "|" & TestCode
                        Else
                            CodeListToTest = TestCode
                        End If

                    End If

                End If
            End If

        Next

        ' For a name like "DECLITE C:1234 NOVATECHLITES" with client id 1234, the C: test passes
        ' and "DECLITE|NOVATECHLITES" goes to IsDiscountBucketApplicable; when no unprefixed token
        ' exists, the result stays True without that call.
        If CodeListToTest <> "" Then
            If ApplyBucket = True Then
                ApplyBucket = IsDiscountBucketApplicable(ow, CodeListToTest, True)

            End If
        End If

        Return ApplyBucket
    End Function

    ''' <summary>
    ''' Returns a discount percent, not a factor, from a slab bucket whose name has a space before
    ''' the size, such as "DOORPANELSLAB$ 80 DISCOUNT", scaled by a count that depends on the
    ''' product type.
    ''' </summary>
    Private Function GetSlabBasePriceDiscount(ByVal ow As WeltaRia.Window, ByVal common As WeltaRia.VSACommon) As Single
        Dim myBucket As ZALDETIA.CommonLibrary.DiscountBucket
        Dim SlabBucket As String = ""
        Dim SlabSize As String = ""
        Dim SlabDiscountBucketName As String = ""
        Dim ThisDiscount As Single = 0
        If Not ow.SeriesID = 20 Then ' Series G
            '-----------------   get slab base price multiplier   ---------------
            If CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Call Height") > 0 Then
                SlabSize = CSSharedFunctions.GetDimensionAnswerDisplayValue(ow, "Call Height")
                SlabSize = SlabSize.Replace("""", "").Replace(" ", "")
            Else
                SlabSize = "CUSTOM"
            End If

            ' ProductType 39 selects the SIDELITE name and every other type selects DOORPANEL, the
            ' same split as GetSlabBasePriceMultiplier.
            If ow.ProductType <> 39 Then ' Not Full Side Lite 
                SlabBucket = "DOORPANELSLAB$"
            Else
                SlabBucket = "SIDELITESLAB$"
            End If
            SlabDiscountBucketName = SlabBucket & " " & SlabSize & " DISCOUNT"
            Dim multi As Integer = 1
            ' Single, Direct and Frieze double the percent, TransomUnit triples it,
            ' SideAndSidelite multiplies it by four, and other types keep it as is.
            Select Case ow.ProductType
                Case ProductTypes.Single, ProductTypes.Direct, ProductTypes.Frieze
                    multi = 2
                Case ProductTypes.TransomUnit
                    multi = 3
                Case ProductTypes.SideAndSidelite
                    multi = 4
                Case Else
            End Select

            myBucket = Nothing
            myBucket = GetDiscountBucketGeneric(SlabDiscountBucketName, common)

            If Not myBucket Is Nothing Then
                If myBucket.DiscountPercent > 0 Then
                    ' A 5 percent bucket on a Single unit gives 10; no bucket or a non-positive
                    ' percent returns 0.
                    ThisDiscount = myBucket.DiscountPercent * multi
                End If
            End If
        End If
        Return ThisDiscount
    End Function

    ''' <summary>
    ''' Builds a factor from the "DECLITE DISCOUNT" discount info in the same steps as
    ''' GetBasePriceMultiplier: date and client filtering, largest percent wins, and 1 when nothing
    ''' qualifies or for SeriesID 20.
    ''' </summary>
    Private Function GetDecliteMultiplier(ByVal ow As WeltaRia.Window, ByVal Common As WeltaRia.VSACommon) As Single
        Dim _bucketSet As String = "DECLITE DISCOUNT"
        Dim ThisMultiplier As Single = 1 'make your best effort to initilize thisMultiplier out of the gate

        If Not ow.SeriesID = 20 Then ' Series G
            '------------set the discount pharse from the AvailableDiscountInfo.Buckets .Name
            Dim discountGotten As ZALDETIA.CommonLibrary.DiscountInfo = Nothing
            For Each thisdiscount As CommonLibrary.DiscountInfo In Common.AvailableDiscountInfos
                If thisdiscount.Name.ToUpper = _bucketSet.ToUpper Then
                    discountGotten = thisdiscount
                    Exit For
                End If
            Next
            'if say  there were no Discounts returned
            Dim DeclitePercentageBucket As ZALDETIA.CommonLibrary.DiscountBucket = Nothing
            If Not discountGotten Is Nothing Then
                Dim vaildBuckets As New Generic.List(Of CommonLibrary.DiscountBucket)

                '--TRANSLATE all the discount.DiscountBuckets list(of ) into vaildBuckets
                '--so we can range test - validate the Effective to, from
                If discountGotten.Buckets.Count > 0 Then
                    For Each amybucket As CommonLibrary.DiscountBucket In discountGotten.Buckets
                        If isBucketDateValid(amybucket) Then

                            '--buckets are also used to apply to a group of discounts, 
                            '--and if this bucket's code is in that group than add it to the vaildBuckets List 
                            If CanApplyGenericBucket(amybucket.Name, ow) = True Then
                                vaildBuckets.Add(amybucket)
                            End If
                        End If
                    Next
                End If


                '--if there were 1 or more than find those with qualified tests,...such as pergroup,per size

                If vaildBuckets.Count > 0 Then
                    'if only one bucket just skip all
                    If vaildBuckets.Count = 1 Then
                        DeclitePercentageBucket = vaildBuckets(0)
                    Else
                        'find the ones that pass for width and height so far and...
                        'hold on to the one that gives the best discount for now....
                        For Each validB As CommonLibrary.DiscountBucket In vaildBuckets
                            If DeclitePercentageBucket Is Nothing Then
                                DeclitePercentageBucket = validB
                            Else
                                ' A strict comparison, so ties keep the earliest bucket in the
                                ' list.
                                If validB.DiscountPercent > DeclitePercentageBucket.DiscountPercent Then
                                    DeclitePercentageBucket = validB
                                End If
                            End If
                        Next
                    End If


                End If '--if vaildBuckets.Count > 0 then
            End If '--if Not discountGotten Is Nothing then

            If Not DeclitePercentageBucket Is Nothing Then
                If DeclitePercentageBucket.DiscountPercent > 0 Then
                    ' A 12 percent declite bucket gives 0.88 as the factor.
                    ThisMultiplier = 1 - (DeclitePercentageBucket.DiscountPercent / 100)
                End If
            End If

        End If

        Return ThisMultiplier
    End Function

    ''' <summary>
    ''' True only when the window is not SeriesID 20, its hinge door glass maker is one of the
    ''' listed manufacturers, and its glass size is one of three insert sizes.
    ''' </summary>
    Private Function GetDecliteMultiplier_IsDecliteSideliteSize(ByVal ow As WeltaRia.Window) As Boolean
        Dim IsSideliteInsert As Boolean = False

        If Not ow.SeriesID = 20 Then ' Series G
            Dim mGlassMft As DoorGlassManufacturer = GetHingeDoorGlassManufacturerEnum(ow)

            ' The listed makers have empty bodies so they fall through to the size check below;
            ' any other maker returns False at once.
            Select Case mGlassMft
                Case DoorGlassManufacturer.Novatech
                Case DoorGlassManufacturer.Trimelite
                Case DoorGlassManufacturer.Masonite
                Case DoorGlassManufacturer.VerreSelect
                Case DoorGlassManufacturer.ODL
                Case DoorGlassManufacturer.VitreArt
                Case DoorGlassManufacturer.Fusion
                Case Else
                    Return False
            End Select

            Dim _glass As String = GetHingeDoorGlassSize(ow, False).ToUpper
            ' The size is upper-cased and trailing spaces are trimmed before matching, so "7 x 64
            ' " matches "7 X 64"; unanswered or empty sizes stay False.
            Select Case _glass.TrimEnd(New [Char]() {" "c})
                Case "UNANSWERED", ""
                Case "7 X 64", "8 X 48", "8 X 36"
                    IsSideliteInsert = True
            End Select


        End If

        Return IsSideliteInsert
    End Function

    ''' <summary>
    ''' Returns the largest percent from "Declite Discount" buckets whose name code passes
    ''' validation for this window, or 0 when none does.
    ''' </summary>
    Private Function GetDecliteDiscount(ByVal ow As WeltaRia.Window) As Single
        Dim DiscountList As List(Of CommonLibrary.DiscountBucket)
        Dim thisDiscount As Single = 0

        DiscountList = Nothing

        If Not ow.ParentCommon Is Nothing Then
            ' ParentCommon is preferred; m_Common is the fallback when the window has no parent.
            DiscountList = GetDiscountBucketListGeneric("Declite Discount", ow.ParentCommon)
        Else
            DiscountList = GetDiscountBucketListGeneric("Declite Discount", m_Common)
        End If

        If Not DiscountList Is Nothing Then
            Dim myBucket As CommonLibrary.DiscountBucket = Nothing
            For Each db As CommonLibrary.DiscountBucket In DiscountList
                Dim _parts As String() = db.Name.Split("|"c)
                ' Only names with exactly one pipe count: "Declite|NOVATECHLITES" gives the code
                ' "NOVATECHLITES" after spaces are trimmed, while names with no pipe or several
                ' pipes are skipped.
                If _parts.Length = 2 Then
                    Dim _decvalue As String = _parts(1).Replace("|", "")
                    Dim _code As String = _decvalue.Trim(New [Char]() {" "c})
                    If GetDecliteDiscount_Validate_Code(ow, _code) Then
                        If myBucket Is Nothing Then
                            myBucket = db
                        Else
                            ' A strict comparison, so buckets with equal percents keep the first
                            ' one found.
                            If myBucket.DiscountPercent < db.DiscountPercent Then
                                myBucket = db
                            End If
                        End If
                    End If


                End If
            Next
            If Not myBucket Is Nothing Then
                thisDiscount = myBucket.DiscountPercent
            End If
        End If
        Return thisDiscount
    End Function
    ''' <summary>
    ''' Tests whether a bucket code applies to the window's glass, reading the sidelite panel
    ''' questions for Sidelite products and the door panel questions for every other type.
    ''' </summary>
    Private Function GetDecliteDiscount_Validate_Code(ByVal ow As WeltaRia.Window, ByVal CodeToValidate As String) As Boolean
        Dim sglscode As WeltaRia.Question
        Dim GroupName As String = ""
        Dim QuestionName As String = ""
        Dim BackendglassFamilyName As String = ""
        Dim ThisIsOn As Boolean = False
        Dim strGlass As String = ""
        Dim glassManuf As String = ""

        Select Case ow.ProductType
            Case ProductTypes.Sidelite
                GroupName = qgSIDELITEPANEL
                QuestionName = "Sidelite Glass Code"
                BackendglassFamilyName = qSIDELITEGLASSFAMILY
            Case Else
                GroupName = qgDOORPANEL
                QuestionName = "Door Glass Code"
                BackendglassFamilyName = qDOORPANELGLASSFAMILY
        End Select

        sglscode = CSSharedFunctions.GetQuestion(ow, GroupName, QuestionName)

        If Not sglscode Is Nothing Then
            strGlass = sglscode.CurrentStringValue

            ' An empty glass code fails every bucket code, ALLLITES included.
            If strGlass <> "" Then
                Select Case CodeToValidate.ToUpper
                    ' ALLLITES applies to any glass code except "NO GLASS".
                    Case "ALLLITES" 'TURN ON DISCOUNT IF WE HAVE GLASS CODE
                        If strGlass <> "NO GLASS" Then
                            ThisIsOn = True
                        End If
                    Case "ALLDECLITES"
                        ' ALLDECLITES upper-cases the family backend name and accepts six makers
                        ' by substring; FUSION is not among them here.
                        glassManuf = CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).ToUpper()
                        If glassManuf.Contains("NOVATECH") Then
                            ThisIsOn = True
                        ElseIf glassManuf.Contains("SPECIALTY") Then
                            ThisIsOn = True
                        ElseIf glassManuf.Contains("ODL") Then
                            ThisIsOn = True
                        ElseIf glassManuf.Contains("SELECT") Then
                            ThisIsOn = True
                        ElseIf glassManuf.Contains("VITRE") Then
                            ThisIsOn = True
                        ElseIf glassManuf.Contains("TRIMLITE") Then
                            ThisIsOn = True
                        End If
                    Case "STDLITES"
                        ' The single-maker codes compare substrings against the backend name
                        ' exactly as it is returned, without upper-casing, unlike ALLDECLITES.
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("STANDARD") Then
                            ThisIsOn = True
                        End If
                    Case "NOVATECHLITES"
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("NOVATECH") Then
                            ThisIsOn = True
                        End If
                    Case "MASONITELITES"
                        ' MASONITELITES is matched by the "SPECIALTY" substring.
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("SPECIALTY") Then
                            ThisIsOn = True
                        End If
                    Case "ODLLITES"
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("ODL") Then
                            ThisIsOn = True
                        End If
                    Case "VERRESELECTLITES"
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("SELECT") Then
                            ThisIsOn = True
                        End If
                    Case "VITREARTLITES"
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("VITRE") Then
                            ThisIsOn = True

                        End If
                    Case "TRIMLITELITES"
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("TRIMLITE") Then
                            ThisIsOn = True
                        End If
                    Case "FUSIONLITES"
                        If CSSharedFunctions.GetAnswerBackendName(ow, GroupName, BackendglassFamilyName).Contains("FUSION") Then
                            ThisIsOn = True
                        End If
                    Case Else

                        ' Any other code must equal the glass code itself, ignoring case, so a
                        ' bucket can target one specific glass.
                        If CodeToValidate.ToUpper = strGlass.ToUpper Then
                            ThisIsOn = True
                        End If

                End Select


            End If
        End If

        Return ThisIsOn
    End Function

    ''' <summary>
    ''' Returns the current glass code for the door or sidelite panel, or an empty string when the
    ''' question is missing, unanswered or "NO GLASS".
    ''' </summary>
    Private Function GetHingeDoorGlassCode(ByVal ow As WeltaRia.Window) As String
        Dim sglscode As WeltaRia.Question
        Dim GroupName As String = ""
        Dim QuestionName As String = ""
        Dim BackendglassFamilyName As String = ""
        Dim DefaultPrice As String = ""

        ' Sidelite products read "Sidelite Glass Code" from the sidelite panel and every other
        ' type reads "Door Glass Code" from the door panel, the same split used in
        ' GetDecliteDiscount_Validate_Code.
        Select Case ow.ProductType
            Case ProductTypes.Sidelite
                GroupName = qgSIDELITEPANEL
                QuestionName = "Sidelite Glass Code"
                BackendglassFamilyName = qSIDELITEGLASSFAMILY
            Case Else
                GroupName = qgDOORPANEL
                QuestionName = "Door Glass Code"
                BackendglassFamilyName = qDOORPANELGLASSFAMILY
        End Select

        sglscode = CSSharedFunctions.GetQuestion(ow, GroupName, QuestionName)

        If Not sglscode Is Nothing Then
            Dim strGlass As String = sglscode.CurrentStringValue
            If strGlass <> "" AndAlso strGlass <> "NO GLASS" Then
                DefaultPrice = strGlass
            End If
        End If

        Return DefaultPrice
    End Function
#End Region

End Class
