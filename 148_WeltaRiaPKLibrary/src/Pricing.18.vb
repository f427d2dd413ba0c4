' Helpers on the partial Pricing class that check whether a door or sidelite slab is stocked, read
' material, sill and grille answers, price glass moulding, choose a general discount, compare
' colours across sides and map series to transport codes. IsSlabStock2015 calls IsFiberglassSlab
' first to decide which attribute groups to query. It then calls FillAttributeDataset twice: once
' to map the slab style and once to look up the stock flag. The moulding price functions read
' their rates and overrides through GetGlassMouldingPricingData. Most functions catch every
' exception and return their default value (False, "" or 0), so a failure looks the same as a
' negative result.
#Region "Imports"

Imports System.Math
Imports ZALDETIA.CommonLibrary

#End Region

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing


    ''' <summary>
    ''' Reads the slab style from the sidelite panel for SwingSideliteUnit windows and from the door
    ''' panel otherwise. It maps that style through the slab-style group, then queries the series
    ''' group by style, call width, call height and an optional texture filter. It returns True when
    ''' any returned flddesc is "S". A Nothing window, a missing dimension or any query error ends
    ''' in the Catch and gives False.
    ''' </summary>
    Private Function IsSlabStock2015(ByVal ow As Window) As Boolean
        Dim bReturn As Boolean = False
        Dim sql As String = ""
        Dim strSlabStyle As String = ""
        Dim sStockFlag As String = ""
        ' Steel slabs keep these grouping IDs. They are replaced by 543 and 444 only when the
        ' fiberglass slab question exists in the panel group.
        Dim sSeriesGroupingID As String = "542"
        Dim sSlabStyleGroupingID As String = "330"
        Dim sSliderWidth As String = ""
        Dim sSliderHeight As String = ""

        Dim dimCallW As Dimension
        Dim dimCallH As Dimension
        Dim dimDataSet As DataTable
        Dim qgSidelite As QuestionGroup
        Dim qgDoor As QuestionGroup

        Try
            If Not ow Is Nothing Then
                If ow.ProductType = ProductTypes.SwingSideliteUnit Then
                    'sidelite
                    qgSidelite = ow.QuestionGroups.Item(qgSIDELITEPANEL)
                    If Not qgSidelite Is Nothing Then
                        If Me.IsFiberglassSlab(ow) Then
                            'Fiberglass slab
                            If Not qgSidelite.Questions.Item(qSIDELITEFIBERGLASSSLAB) Is Nothing Then
                                sSeriesGroupingID = "543"
                                sSlabStyleGroupingID = "444"
                                strSlabStyle = qgSidelite.Questions.Item(qSIDELITEFIBERGLASSSLAB).CurrentAnswerBackendName
                            End If
                            If Not qgSidelite.Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE) Is Nothing Then
                                ' The texture answer is uppercased and "WOODGRAIN " is removed, so
                                ' "Woodgrain Oak" filters on attrvalue = 'OAK'. The filter is
                                ' added only to the second query, and it is set even when the slab
                                ' question is missing.
                                sStockFlag = " and attrvalue = '" & _
                                             qgSidelite.Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswerBackendName.ToUpper.Replace("WOODGRAIN ", "").Replace("'", "''") & "'"
                            End If
                        ElseIf Not qgSidelite.Questions.Item(qSIDELITESTEELSLAB) Is Nothing Then
                            'Steel slab
                            strSlabStyle = qgSidelite.Questions.Item(qSIDELITESTEELSLAB).CurrentAnswerBackendName
                        End If
                    End If
                Else
                    'door slab
                    qgDoor = ow.QuestionGroups.Item(qgDOORPANEL)
                    If Not qgDoor Is Nothing Then
                        If Me.IsFiberglassSlab(ow) Then
                            If Not qgDoor.Questions.Item(qDOORPANELFIBERGLASSSLAB) Is Nothing Then
                                sSeriesGroupingID = "543"
                                sSlabStyleGroupingID = "444"
                                strSlabStyle = qgDoor.Questions.Item(qDOORPANELFIBERGLASSSLAB).CurrentAnswerBackendName
                            End If
                            If Not qgDoor.Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE) Is Nothing Then
                                sStockFlag = " and attrvalue = '" & _
                                             qgDoor.Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswerBackendName.ToUpper.Replace("WOODGRAIN ", "").Replace("'", "''") & "'"
                            End If
                        ElseIf Not qgDoor.Questions.Item(qDOORPANELSTEELSLAB) Is Nothing Then
                            strSlabStyle = qgDoor.Questions.Item(qDOORPANELSTEELSLAB).CurrentAnswerBackendName
                        End If
                    End If
                End If
            End If

            'check if any different fromated design number
            sql = "select attrvalue from attributes where groupID = " & sSlabStyleGroupingID & " and  attr1 = '" & strSlabStyle.ToString.Replace("'", "''") & "'"
            ' The loop keeps the value from the last row, so with several matches the last one
            ' wins. With no rows, strSlabStyle keeps the raw answer name.
            dimDataSet = Nothing
            Me.FillAttributeDataset(sql, dimDataSet)
            If Not dimDataSet Is Nothing Then
                For Each rowDesign As DataRow In dimDataSet.Rows
                    strSlabStyle = rowDesign.Item(0).ToString
                Next
            End If

            ' Dimensions are looked up by display name. If ow is Nothing, this line throws and the
            ' Catch returns False.
            dimCallW = ow.Dimensions("Call Width")
            dimCallH = ow.Dimensions("Call Height")

            ' Custom heights are tested in the order 79, 84, 95, 75, and 75 becomes "75 7/8". For
            ' example, "Custom 84" gives "84". A custom height matching none of these leaves attr3
            ' = '' in the query.
            If dimCallH.CurrentAnswerBackendName.ToUpper.Contains("CUSTOM") Then
                If dimCallH.CurrentAnswerBackendName.ToUpper.Contains("79") Then
                    sSliderHeight = "79"
                ElseIf dimCallH.CurrentAnswerBackendName.ToUpper.Contains("84") Then
                    sSliderHeight = "84"
                ElseIf dimCallH.CurrentAnswerBackendName.ToUpper.Contains("95") Then
                    sSliderHeight = "95"
                ElseIf dimCallH.CurrentAnswerBackendName.ToUpper.Contains("75") Then
                    sSliderHeight = "75 7/8"
                End If
            Else
                ' Standard heights use the first two characters of the display name, so "80 in"
                ' gives "80" and a leading "75" becomes "75 7/8". A name shorter than two
                ' characters throws and gives False.
                sSliderHeight = dimCallH.CurrentAnswer.DisplayName.Substring(0, 2)
                sSliderHeight = sSliderHeight.Replace("75", "75 7/8")
            End If

            ' Only the first two characters of the width display name are compared against attr2.
            sSliderWidth = dimCallW.CurrentAnswer.DisplayName.Substring(0, 2)

            sql = "select flddesc from attributes where groupID = " & sSeriesGroupingID & " and  attr1 = '" & strSlabStyle.ToString.Replace("'", "''") & _
            "' and attr2='" & sSliderWidth.Replace("'", "''") & "' and attr3='" & sSliderHeight.Replace("'", "''") & "'" & sStockFlag
            Me.FillAttributeDataset(sql, dimDataSet)
            If Not dimDataSet Is Nothing Then
                For Each row As DataRow In dimDataSet.Rows
                    ' One row equal to "S" is enough. Later rows cannot set the result back to
                    ' False.
                    If row.Item(0).ToString = "S" Then
                        bReturn = True
                    End If
                Next
            End If

        Catch ex As Exception

        End Try

        Return bReturn

    End Function
    ''' <summary>
    ''' Returns True only when the "Unit Type" group has a visible slab material question whose
    ''' current answer's backend name is "FIBERGLASS", in any letter case. A hidden or unanswered
    ''' question counts as not fiberglass.
    ''' </summary>
    Public Function IsFiberglassSlab(ByVal ow As Window) As Boolean
        Dim bReturn As Boolean = False

        If Not ow Is Nothing Then
            If Not ow.QuestionGroups.Item("Unit Type") Is Nothing Then
                If Not ow.QuestionGroups.Item("Unit Type").Questions.Item(qSLABMATERIAL) Is Nothing Then
                    If ow.QuestionGroups.Item("Unit Type").Questions.Item(qSLABMATERIAL).Visible Then
                        If Not ow.QuestionGroups.Item("Unit Type").Questions.Item(qSLABMATERIAL).CurrentAnswer Is Nothing Then
                            If ow.QuestionGroups.Item("Unit Type").Questions.Item(qSLABMATERIAL).CurrentAnswer.BackendName.ToUpper = "FIBERGLASS" Then
                                bReturn = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return bReturn

    End Function
    Public Function IsAllPVCSill(ByVal ow As Window) As Boolean
        Dim bReturn As Boolean = False

        Dim sSill As String

        ' The uppercased sill type answer must equal "ALL PVC SILL" exactly. Any other text,
        ' including extra spaces, gives False.
        sSill = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME_SILLTYPE).ToUpper
        If sSill = "ALL PVC SILL" Then
            bReturn = True
        End If

        Return bReturn

    End Function


    ''' <summary>
    ''' Returns the "Grille Division Type" value of the first glass, but only when a grille pattern
    ''' is set and at least one glass exists. Otherwise it returns "". If the question is missing,
    ''' the caller gets "Grille Division Type Not Found" rather than "".
    ''' </summary>
    Private Function GetGrillDivisionType(ByVal ow As Window) As String

        Dim sReturn As String = ""
        Dim GrillPatternName As String = ""
        Dim grillDivision As String = ""

        Try
            Dim patvalues As New Dictionary(Of String, String)

            If Not ow.Grillepattern Is Nothing Then
                GrillPatternName = ow.Grillepattern.DisplayName
                If ow.glass.Count > 0 Then
                    Dim ogl As Glass = ow.glass(0)
                    Dim pat As AGrillePattern = ow.Grillepattern
                    grillDivision = GetPatternValue(ogl, "Grille Division Type")

                End If

            End If

        Catch ex As Exception



        End Try

        Return grillDivision

    End Function

    ''' <summary>
    ''' Formats a glass question's value according to its type. Dimension and formula questions give
    ''' their float value converted to text. Choice questions give the answer backend name, and
    ''' string questions give the string value. Any other question type returns "". A Nothing glass
    ''' or a missing question returns KeyName followed by " Not Found".
    ''' </summary>
    Private Function GetPatternValue(ByVal oglass As Glass, ByVal KeyName As String) As String

        Dim PatValue As String = ""

        If Not oglass Is Nothing Then
            Dim pat As Question = oglass.Questions(KeyName)
            If Not pat Is Nothing Then
                Select Case pat.QuestionType
                    Case QuestionTypes.ctDimension, QuestionTypes.ctFormula
                        PatValue = pat.CurrentFloatValue
                    Case QuestionTypes.ctChoices
                        PatValue = pat.CurrentAnswerBackendName
                    Case QuestionTypes.ctString
                        PatValue = pat.CurrentStringValue
                End Select

                Return PatValue
            End If
        End If
        Return KeyName + " Not Found"
    End Function

    ''' <summary>
    ''' Looks up AttrValue in attribute group 608 by three keys. A Nothing key is treated as "" and
    ''' quotes are doubled. When several rows match, the last row wins. No match or an error returns
    ''' "", which callers passing the result to Single.Parse turn into an exception.
    ''' </summary>
    Private Function GetGlassMouldingPricingData(ByVal attr1 As String, ByVal attr2 As String, ByVal attr3 As String) As String
        Dim sReturn As String = ""
        Dim dt As DataTable
        Dim sql As String
        Dim row As DataRow
        Dim ex As Exception

        Try
            sql = "SELECT AttrValue FROM Attributes WHERE GroupID = 608 AND Attr1='" & If(attr1, "").Replace("'", "''") & _
                  "' AND Attr2='" & If(attr2, "").Replace("'", "''") & "' AND Attr3='" & If(attr3, "").Replace("'", "''") & "'"
            dt = Nothing
            Me.FillAttributeDataset(sql, dt)
            If Not dt Is Nothing Then
                For Each row In dt.Rows
                    sReturn = row.Item(0).ToString
                Next
            End If

        Catch ex

        End Try

        Return sReturn
    End Function

    ''' <summary>
    ''' Prices aluminium moulding from the glass perimeter with two inches added to each side. For
    ''' 20 x 30 glass at 0.5 per inch with a base of 10: ((30+2)+(20+2))*2 = 108, 108*0.5 = 54, plus
    ''' 10 gives 64. A minimum of 75 would then raise this to 75. A moulding answer without "ALUM"
    ''' gives 0.
    ''' </summary>
    Private Function GetAluminumGlassMouldingPrice(ByVal ow As Window) As Single
        Dim sReturn As Single = 0

        Try
            Dim dGlassWidth As Single = 0
            Dim dGlassHeight As Single = 0
            Dim dPricePerLinearIn As Single = 0
            Dim dBasePrice As Single = 0
            Dim dMinimumPrice As Single = 0
            Dim sPrice As Single = 0

            dGlassWidth = Me.GetGlassWidth(ow)
            dGlassHeight = Me.GetGlassHeight(ow)

            Dim qg As QuestionGroup
            Dim q As Question

            If ow.ProductType = ProductTypes.SwingSideliteUnit Then
                qg = ow.QuestionGroups.Item(qgSIDELITEPANEL)
                ' The question name depends on the product type. If the panel group or question is
                ' missing, the exception is caught and the price is 0.
                q = qg.Questions.Item("Sidelite Glass Moulding")
            Else
                qg = ow.QuestionGroups.Item(qgDOORPANEL)
                q = qg.Questions.Item("Glass Moulding")
            End If

            If q.CurrentAnswerBackendName.ToUpper.Contains("ALUM") Then
                'is there aluminum glass moulding?
                dPricePerLinearIn = Single.Parse(Me.GetGlassMouldingPricingData("Aluminum glass moulding price per linear inch", "0", "0"))
                dBasePrice = Single.Parse(Me.GetGlassMouldingPricingData("Aluminum glass moulding base price", "0", "0"))
                dMinimumPrice = Single.Parse(Me.GetGlassMouldingPricingData("Aluminum glass moulding minimum price", "0", "0"))
                sPrice = (((dGlassHeight + 2) + (dGlassWidth + 2)) * 2 * dPricePerLinearIn) + dBasePrice
                If sPrice < dMinimumPrice Then
                    sPrice = dMinimumPrice
                End If

            End If
            ' The price is rounded to one decimal with the library Round overload in the Up
            ' direction.
            sReturn = Round(sPrice, 1, RoundingDirections.Up)

        Catch ex As Exception

        End Try

        Return sReturn

    End Function

    ''' <summary>
    ''' First looks for a table override keyed by this function's name and the glass width and
    ''' height as text. A non-empty override is parsed and returned as is, skipping the minimum and
    ''' rounding. Without an override, it uses the same aluminium perimeter calculation as
    ''' GetAluminumGlassMouldingPrice.
    ''' </summary>
    Private Function GetAluminumGlassMouldingPrice_H2015(ByVal ow As Window) As Single
        Dim sReturn As Single = 0

        Try

            Dim dGlassWidth As Single = 0
            Dim dGlassHeight As Single = 0

            dGlassWidth = Me.GetGlassWidth(ow)
            dGlassHeight = Me.GetGlassHeight(ow)

            Dim strReturn As String
            ' Single.ToString follows the current culture, so a width of 20.5 becomes "20.5" or
            ' "20,5". The Attr2 and Attr3 keys must match that text exactly.
            strReturn = GetGlassMouldingPricingData("GetAluminumGlassMouldingPrice_H2015", dGlassWidth.ToString, dGlassHeight.ToString)
            If strReturn <> "" Then
                sReturn = Single.Parse(strReturn)
                ' The GoTo leaves the Try block and jumps straight to the return, keeping the
                ' override value.
                GoTo biz_exit
            End If

            Dim dPricePerLinearIn As Single
            Dim dBasePrice As Single
            Dim dMinimumPrice As Single
            Dim sPrice As Single = 0

            Dim qg As QuestionGroup
            Dim q As Question

            If ow.ProductType = ProductTypes.SwingSideliteUnit Then
                qg = ow.QuestionGroups.Item(qgSIDELITEPANEL)
                q = qg.Questions.Item("Sidelite Glass Moulding")
            Else
                qg = ow.QuestionGroups.Item(qgDOORPANEL)
                q = qg.Questions.Item("Glass Moulding")
            End If

            If q.CurrentAnswerBackendName.ToUpper.Contains("ALUM") Then
                'is there aluminum glass moulding?
                dPricePerLinearIn = Single.Parse(Me.GetGlassMouldingPricingData("Aluminum glass moulding price per linear inch", "0", "0"))
                dBasePrice = Single.Parse(Me.GetGlassMouldingPricingData("Aluminum glass moulding base price", "0", "0"))
                dMinimumPrice = Single.Parse(Me.GetGlassMouldingPricingData("Aluminum glass moulding minimum price", "0", "0"))
                sPrice = (((dGlassHeight + 2) + (dGlassWidth + 2)) * 2 * dPricePerLinearIn) + dBasePrice
                If sPrice < dMinimumPrice Then
                    sPrice = dMinimumPrice
                End If

            End If
            sReturn = Round(sPrice, 1, RoundingDirections.Up)

        Catch ex As Exception

        End Try
biz_exit:
        Return sReturn

    End Function
    ''' <summary>
    ''' Prices PVC moulding with the same perimeter formula, but with no moulding-type check and no
    ''' minimum price. For 20 x 30 glass at 0.25 per inch with a base of 5: 108*0.25 = 27, plus 5
    ''' gives 32.
    ''' </summary>
    Private Function GetPVCGlassMouldingPrice(ByVal ow As Window) As Single
        Dim sReturn As Single = 0

        Try

            Dim dGlassWidth As Single = 0
            Dim dGlassHeight As Single = 0
            Dim dPricePerLinearIn As Single = 0
            Dim dBasePrice As Single = 0
            Dim sPrice As Single = 0

            dGlassWidth = Me.GetGlassWidth(ow)
            dGlassHeight = Me.GetGlassHeight(ow)

            dPricePerLinearIn = Single.Parse(Me.GetGlassMouldingPricingData("PVC glass moulding price per linear inch", "0", "0"))
            dBasePrice = Single.Parse(Me.GetGlassMouldingPricingData("PVC glass moulding base price", "0", "0"))
            sReturn = Round((((dGlassHeight + 2) + (dGlassWidth + 2)) * 2 * dPricePerLinearIn) + dBasePrice, 1, RoundingDirections.Up)

        Catch ex As Exception

        End Try

        Return sReturn
    End Function

    ''' <summary>
    ''' Returns a parsed override keyed by this function's name and the glass size when one exists.
    ''' Otherwise it uses the PVC perimeter formula with the standard PVC rates.
    ''' </summary>
    Public Function GetPVCGlassMouldingPrice_PromoPLus2015(ByVal ow As Window) As Single

        Dim sReturn As Single = 0

        Try
            Dim dGlassWidth As Single = 0
            Dim dGlassHeight As Single = 0

            dGlassWidth = Me.GetGlassWidth(ow)
            dGlassHeight = Me.GetGlassHeight(ow)

            Dim strReturn As String
            strReturn = GetGlassMouldingPricingData("GetPVCGlassMouldingPrice_PromoPLus2015", dGlassWidth.ToString, dGlassHeight.ToString)
            If strReturn <> "" Then
                sReturn = Single.Parse(strReturn)
                GoTo biz_exit
            End If

            Dim dPricePerLinearIn As Single
            Dim dBasePrice As Single

            dPricePerLinearIn = Single.Parse(Me.GetGlassMouldingPricingData("PVC glass moulding price per linear inch", "0", "0"))
            dBasePrice = Single.Parse(Me.GetGlassMouldingPricingData("PVC glass moulding base price", "0", "0"))
            sReturn = Round((((dGlassHeight + 2) + (dGlassWidth + 2)) * 2 * dPricePerLinearIn) + dBasePrice, 1, RoundingDirections.Up)

        Catch ex As Exception

        End Try
biz_exit:
        Return sReturn

    End Function

    ''' <summary>
    ''' Same override-then-formula flow, but with the PVC Contemporain per-inch rate and base price.
    ''' </summary>
    Public Function GetPVCGlassMouldingUpcharge_Contemporain(ByVal ow As Window) As Single
        Dim sReturn As Single = 0

        Try

            Dim dGlassWidth As Single = 0
            Dim dGlassHeight As Single = 0

            dGlassWidth = Me.GetGlassWidth(ow)
            dGlassHeight = Me.GetGlassHeight(ow)

            Dim strReturn As String
            strReturn = GetGlassMouldingPricingData("GetPVCGlassMouldingUpcharge_Contemporain", dGlassWidth.ToString, dGlassHeight.ToString)
            If strReturn <> "" Then
                sReturn = Single.Parse(strReturn)
                GoTo biz_exit
            End If

            Dim dPricePerLinearIn As Single
            Dim dBasePrice As Single

            dPricePerLinearIn = Single.Parse(Me.GetGlassMouldingPricingData("PVC Contemporain glass moulding price per linear inch", "0", "0"))
            dBasePrice = Single.Parse(Me.GetGlassMouldingPricingData("PVC Contemporain glass moulding base price", "0", "0"))
            sReturn = Round((((dGlassHeight + 2) + (dGlassWidth + 2)) * 2 * dPricePerLinearIn) + dBasePrice, 1, RoundingDirections.Up)

        Catch ex As Exception

        End Try
biz_exit:
        Return sReturn
    End Function

    ''' <summary>
    ''' Derives a product category from the windows, reads the client ID, group and region, and
    ''' scans discount infos named "GENERAL DISCOUNT" for buckets whose names contain that category.
    ''' The first bucket found in this priority wins: client-specific in-date, group, region, then
    ''' category-only in-date. It returns DiscountPercent/100, so 15 gives 0.15. With no bucket it
    ''' returns 0.
    ''' </summary>
    Public Function GetGeneralDiscountValue(ByVal oc As VSACommon) As Single

        Dim s As Single = 0
        Dim sGPID As String
        Dim sRegion As String
        Dim sGroupBucket As String
        Dim woS As Windowset
        Dim w As Window
        Dim SelectedDiscountInfo As DiscountInfo
        Dim thereDI As DiscountInfo
        Dim SelectedDiscountBucket As DiscountBucket
        Dim specificCBucket As DiscountBucket
        Dim GroupBucket As DiscountBucket
        Dim RegionBucket As DiscountBucket
        Dim SelectedProduct As String = ""
        ' The inner loop walks oc.Windows on every pass of the outer loop, so the result depends
        ' only on oc.Windows. The first sliding window gives "SLIDER" and the first window that is
        ' neither sliding nor direct gives "HINGED". If every window is direct, the result is
        ' "TOPLITE". With no windows it stays "", and since every name contains "", each bucket
        ' then passes the category test.
        For Each woS In oc.WindowSets
            For Each w In oc.Windows
                SelectedProduct = w.BaseProductType.ToString
                If SelectedProduct.ToUpper.Contains("SLIDING") Then
                    SelectedProduct = "SLIDER"
                    Exit For
                Else
                    If SelectedProduct.ToUpper.Contains("DIRECT") Then
                        SelectedProduct = "TOPLITE"
                    Else
                        SelectedProduct = "HINGED"
                        Exit For
                    End If
                End If
            Next
        Next

        SelectedDiscountBucket = Nothing
        GroupBucket = Nothing
        specificCBucket = Nothing
        RegionBucket = Nothing
        ' This first call sits outside the Try, so an exception here leaves the function instead
        ' of being caught.
        sGPID = Me.GetClientIntegrationID(oc)
        SelectedDiscountInfo = Nothing
        sGroupBucket = ""
        sRegion = ""

        Try
            ' If any of these calls fails, the group and region stay "" and sGPID keeps its
            ' earlier value.
            sGPID = Me.GetClientIntegrationID(oc)
            sGroupBucket = Me.GetClientGroupRegionInfo(oc)
            sRegion = Me.GetClientRegion(oc, sGPID)

        Catch ex As Exception 'did not get client info

        End Try


        ' Each matching info replaces SelectedDiscountInfo, and each Exit For in the bucket loop
        ' leaves only that loop. A later general discount info can therefore overwrite buckets
        ' chosen from an earlier one. A matching info with no buckets stops the scan of any
        ' remaining infos.
        For Each thereDI In oc.AvailableDiscountInfos
            If thereDI.Name.ToUpper.Contains("GENERAL DISCOUNT") Then
                SelectedDiscountInfo = thereDI

                If Not thereDI.Buckets Is Nothing AndAlso thereDI.Buckets.Count > 0 Then

                    For Each thereDB As DiscountBucket In thereDI.Buckets

                        If thereDB.Name.ToUpper.Contains(SelectedProduct.ToUpper) Then
                            'specific client
                            If sGPID <> "" Then
                                If thereDB.Name.ToUpper.Contains(sGPID.ToUpper) Then
                                    ' The date window is inclusive at both ends. A client bucket
                                    ' that is in date ends the bucket scan, and an out-of-date one
                                    ' is ignored.
                                    If Today <= thereDB.EndDate And Today >= thereDB.StartDate Then
                                        'get discountbucket for today
                                        SelectedDiscountBucket = thereDB
                                        Exit For
                                    ElseIf Today > thereDB.EndDate Or Today < thereDB.StartDate Then
                                        'nothing to do
                                    Else
                                        SelectedDiscountBucket = thereDB
                                    End If
                                Else
                                    'group & Region info
                                    If thereDB.Name.ToUpper.Contains("REGION") Then
                                        ' The region must appear in brackets with its spaces
                                        ' removed, so region "North Shore" matches a name
                                        ' containing "[NORTHSHORE]". Group and region buckets are
                                        ' taken without any date check.
                                        If thereDB.Name.ToUpper.Contains("[" & sRegion.ToUpper.Replace(" ", "") & "]") Then
                                            RegionBucket = thereDB
                                        End If
                                    Else
                                        ' Group matching needs a non-empty group name. Without
                                        ' that check, Contains("") would match every bucket.
                                        If thereDB.Name.ToUpper.Contains(sGroupBucket.ToUpper) And sGroupBucket <> "" Then
                                            GroupBucket = thereDB
                                        Else
                                            ' A category-only bucket's name must equal the
                                            ' category once spaces are removed, so "Hinged" or
                                            ' "HIN GED" both match "HINGED".
                                            If thereDB.Name.ToUpper.Replace(" ", "") = SelectedProduct.ToUpper.Replace(" ", "") Then
                                                If Today <= thereDB.EndDate And Today >= thereDB.StartDate Then
                                                    'get discountbucket for today
                                                    specificCBucket = thereDB
                                                ElseIf Today > thereDB.EndDate Or Today < thereDB.StartDate Then
                                                    'nothing to do
                                                Else
                                                    specificCBucket = thereDB
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Without a client ID, the first in-date bucket whose name
                                ' contains the category is taken.
                                If Today <= thereDB.EndDate And Today >= thereDB.StartDate Then
                                    'get discountbucket for today
                                    SelectedDiscountBucket = thereDB
                                    Exit For
                                ElseIf Today > thereDB.EndDate Or Today < thereDB.StartDate Then
                                    'nothing to do
                                Else
                                    SelectedDiscountBucket = thereDB
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Else
                    Exit For
                End If
            End If
        Next

        ' The client bucket outranks group, group outranks region, and region outranks the
        ' category-only bucket.
        If Not SelectedDiscountInfo Is Nothing Then
            If Not SelectedDiscountBucket Is Nothing Then
                s = SelectedDiscountBucket.DiscountPercent / 100
            ElseIf Not GroupBucket Is Nothing Then
                s = GroupBucket.DiscountPercent / 100
            ElseIf Not RegionBucket Is Nothing Then
                s = RegionBucket.DiscountPercent / 100
            ElseIf Not specificCBucket Is Nothing Then
                s = specificCBucket.DiscountPercent / 100
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' Finds the first visible, non-description colour question whose backend name, uppercased with
    ''' spaces removed, contains partcolored. It compares that answer with the next such question
    ''' that has a different name. The result is that comparison, or False when fewer than two
    ''' questions match or an error occurs.
    ''' </summary>
    Public Function IsSameColorInAndOut(ByVal oW As Window, ByVal partcolored As String) As Boolean
        Dim bReturn As Boolean = False

        Dim colorOnOneSide As String = ""
        Dim colorSideVariableName As String = ""

        Try
            If Not oW Is Nothing Then
                Dim qg As QuestionGroup = oW.QuestionGroups(qgCOLORFINISH)
                If Not qg Is Nothing Then
                    For Each q As Question In qg.Questions
                        ' The "Description" test is case-sensitive and is applied to the name with
                        ' its spaces kept.
                        If q Is Nothing OrElse Not q.Visible OrElse q.BackendName.Contains("Description") Then Continue For
                        ' Only the question name has its spaces stripped, so partcolored must
                        ' contain no spaces to match. For example, "FRAME" matches "Frame
                        ' Interior".
                        If q.BackendName.ToUpper.Replace(" ", "").Contains(partcolored.ToUpper) Then
                            ' A matching question with no current answer throws here, and the
                            ' Catch turns that into False.
                            colorOnOneSide = q.CurrentAnswer.BackendName
                            colorSideVariableName = q.BackendName.ToUpper
                            Exit For
                        End If
                    Next

                    For Each q As Question In qg.Questions
                        If q Is Nothing OrElse Not q.Visible OrElse q.BackendName.Contains("Description") Then Continue For
                        If q.BackendName.ToUpper.Replace(" ", "").Contains(partcolored.ToUpper) AndAlso _
                           q.BackendName.ToUpper <> colorSideVariableName Then
                            If colorOnOneSide <> q.CurrentAnswer.BackendName Then
                                Return False
                            Else
                                Return True
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Maps each non-accessory window's series to a transport group. Later windows overwrite
    ''' earlier ones, so the last recognised series decides the result. Unknown series leave the
    ''' previous value in place.
    ''' </summary>
    Private Function GetTransportGroup(ByVal oc As VSACommon) As String
        Dim sReturn As String = ""

        For Each ws As Windowset In oc.WindowSets
            For Each w As Window In ws.Windows
                If w.ProductType <> ProductTypes.Accessory Then
                    Select Case w.SeriesName
                        Case "Renaissance", "Renaissance 2023"
                            sReturn = "PVC Slider"

                        Case "Belle-Vue Prima", "Belle-Vue Prima 2023"
                            sReturn = "PVC Slider"

                        Case "Belle-Vue Prestige", "Belle-Vue Prestige 2023"
                            sReturn = "PVC Slider"

                        Case "Odyssey", "Odyssey 2023"
                            sReturn = "PVC Slider"

                        Case "Odyssey Select"
                            sReturn = "PVC Slider"

                        Case "Luma"
                            sReturn = "Aluminum Slider"

                        Case "2Plus2"
                            sReturn = "Aluminum Slider"

                        Case "Gold Entranceways", "Platinum Entranceways"

                            sReturn = "Hinge Door"
                            Dim qg As QuestionGroup = w.QuestionGroups("Unit Type")
                            If Not qg Is Nothing Then
                                Dim q As Question = qg.Questions(qUNITTYPE_COMMODITYDOOR)
                                If Not q Is Nothing AndAlso Not q.CurrentAnswer Is Nothing Then
                                    ' The answer backend name is compared with the question
                                    ' constant itself. Only that exact answer marks the door as a
                                    ' commodity door.
                                    If q.CurrentAnswerBackendName = qUNITTYPE_COMMODITYDOOR Then
                                        sReturn = "Commodity Hinge Door"
                                    End If
                                End If
                            End If

                            ' Non-commodity doors are "Single Hinge Door" only when the window set
                            ' is a standalone hinge. Every other case gives "Wide Hinge Door".
                            If Not sReturn.Contains("Commodity") Then
                                If ws.BaseProductType = ProductTypes.Hinge And ws.ProductConfiguration = ProductConfigurations.Standalone Then
                                    sReturn = "Single Hinge Door"
                                Else
                                    sReturn = "Wide Hinge Door"
                                End If
                            End If
                    End Select
                End If
            Next
        Next

        Return sReturn

    End Function

    ''' <summary>
    ''' Gives a series code from the name of each non-accessory window. SeriesID values 21 to 24
    ''' then override the name-based code. The last window processed decides the result, and ""
    ''' means no match.
    ''' </summary>
    Private Function GetSpecTransOverride(ByVal oc As VSACommon) As String
        Dim sReturn As String = ""

        For Each ws As Windowset In oc.WindowSets
            For Each w As Window In ws.Windows
                If w.ProductType = ProductTypes.Accessory Then Continue For

                Select Case w.SeriesName
                    Case "Renaissance"
                        sReturn = "REN"
                    Case "Belle-Vue Prima"
                        sReturn = "BVE"
                    Case "Belle-Vue Prestige"
                        sReturn = "BVP"
                    Case "Odyssey"
                        sReturn = "ODY"
                    Case "Odyssey Select"
                        sReturn = "OWS"
                    Case "Luma"
                        sReturn = "LUM"
                    Case "2Plus2"
                        sReturn = "2P2"
                    Case "Gold Entranceways"
                        sReturn = "STR"
                    Case "Platinum Entranceways"
                        sReturn = "SOP"
                End Select

                ' This check runs after the name match, so a SeriesID of 22 gives "REN" whatever
                ' the series name is.
                Select Case w.SeriesID
                    Case 21
                        sReturn = "ODY"
                    Case 22
                        sReturn = "REN"
                    Case 23
                        sReturn = "BVE"
                    Case 24
                        sReturn = "BVP"
                End Select
            Next
        Next
        Return sReturn
    End Function

End Class
