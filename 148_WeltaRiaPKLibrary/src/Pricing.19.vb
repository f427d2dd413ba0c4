' Works out booking discounts and supporting lookups for a quote held in a VSACommon object, by
' walking its WindowSets, Windows, QuestionGroups and Questions. The booking routine builds a net
' base from the quote's pricing modifiers and discounts, tests each window against several
' eligibility rules, and adds at most one BOOKING discount at a single percentage. The helpers
' check door slab widths, list hidden unanswered questions and collect distinct paint colors from
' the color finish answers. A database lookup reads a part's cost and resale price from an item
' table and derives a price when no resale price is stored. The color and database routines catch
' every exception and return whatever they had built, which for the database lookup is 0.
Imports System.Data.SqlClient
Imports WeltaRia
Imports WeltaRia.VSACommon
Imports System.Xml.Serialization
Partial Public Class Pricing
    Inherits GeneratedScript_Pricing


#Region " CONSTANTS "

    'PROJECT-SPECIFIC & FEATURE-SPECIFIC CONSTANTS TO BE DEFINED HERE

#Region " Questions "
    ' Unit Type

#End Region

#Region " Question Groups "
    ' Glass

    'Frame


#End Region

#Region " Questions "
#End Region

#End Region

    ''' <summary>
    ''' Reads only the modifiers and discounts already on oC, so any added after this call are not
    ''' part of the base used for the BOOKING percentage.
    ''' </summary>
    Private Sub ApplyBookingOrders(ByVal oC As VSACommon)
        Dim idx As Integer
        Dim valSubTotal As Single = 0
        Dim valDiscount As Single = 0
        Dim valDiscountNet As Single = 0

        'GENERAL : Calcul sous total
        For idx = 0 To oC.PricingModifiers.Count - 1 'Loop through the pricing modifiers
            ' Every modifier counts toward the subtotal, whatever its name or sign.
            valSubTotal += CSng(oC.PricingModifiers(idx).Value)
        Next

        'GENERAL : Calcul des discount total 
        For idx = 0 To oC.Discounts.Count - 1 'Loop through the discounts
            ' The match is a case-insensitive substring test, so names like "General 10%" or
            ' "transport" both count. Example: modifiers 1000 and 200 with one GENERAL discount of
            ' 100 give a net base of 1100.
            If oC.Discounts(idx).Name.ToUpper.Contains("GENERAL") OrElse oC.Discounts(idx).Name.ToUpper.Contains("TRANSPORT") Then
                valDiscount += CSng(oC.Discounts(idx).Value)
            End If
        Next

        'GENERAL : Calcul du sous total net.
        valDiscountNet = valSubTotal - valDiscount

        'CAS 6% BASIC CAS : CAS 
        Dim bEligibleCriteria2 As Boolean = False

        'CAS 5% INTERMEDIATE CAS : Preferred and CAS
        Dim bEligibleCriteria3 As Boolean = False

        'CAS 3% LEAD DOOR : Terasse 2013
        Dim bEligibleCriteria6 As Boolean = False

        'CAS 4% PREMIUM CAS : Maple and CAS
        Dim bEligibleCriteria4 As Boolean = False

        'CAS 6% BASIC CAS : CAS 
        If HasBookingTerms(oC) AndAlso isCommodity(oC) Then
            ' Both checks must hold. The flags set in this method start as False and are only ever
            ' set to True, never cleared.
            bEligibleCriteria2 = True
        End If

        'CAS 5% INTERMEDIATE CAS : PREFERRED & CAS
        For Each Windowset As Windowset In oC.WindowSets
            For Each Window As Window In Windowset.Windows
                If Not Window Is Nothing Then

                    ' A single qualifying window anywhere in the quote is enough to set the flag
                    ' for the whole quote.
                    If IsPreferedSelection(Window) Then ' true for preferred items
                        bEligibleCriteria3 = True
                    End If

                    If IsBooking2013Terrasse(Window) Then
                        bEligibleCriteria6 = True
                    End If

                End If
            Next
        Next


        'CAS 4% PREMIUM CAS : MAPLE & CAS
        For Each Windowset As Windowset In oC.WindowSets
            For Each Window As Window In Windowset.Windows
                If Not Window Is Nothing Then
                    ' Dimensions, jamb depth, glass and frame answers are read for every window,
                    ' whatever its brand, and are then compared only for the two brands below.
                    Dim ProductBrand As String = CSSharedFunctions.GetAnswerBackendName(Window, "Unit Type", qUNITTYPE_PRODUCTBRANDING)

                    Dim NumWidth As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(Window, "Call Width")

                    Dim NumHeight As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(Window, "Call Height")

                    Dim JamDepht As Single = CSSharedFunctions.GetAnswerFloatValue(Window, qgFRAME, qFRAMEJAMBDEPTH)

                    Dim GlassType As String = CSSharedFunctions.GetAnswerBackendName(Window, qgGLASS, qGLASS_GLASSTYPE)

                    Dim FrameType As String = CSSharedFunctions.GetAnswerBackendName(Window, qgFRAME, "Brickmould or Nail Fin")


                    ' The comparisons use exact equality on Single values. 81.1875, 59.375,
                    ' 70.375, 7.25 and 5.5 are exact binary fractions, so an answer that parses to
                    ' exactly these values compares equal.
                    If ProductBrand = "OMEGA" Then
                        If JamDepht = 7.25 AndAlso NumHeight = 81.1875 Then
                            If NumWidth = 59.375 OrElse NumWidth = 70.375 Then
                                If GlassType = "CLEAR" OrElse GlassType = "LOW-E/ARGON" Then
                                    bEligibleCriteria4 = True
                                End If
                            End If
                        End If
                    End If

                    If ProductBrand = "NUANCE" Then
                        If JamDepht = 5.5 AndAlso NumHeight = 79.1875 Then
                            If NumWidth = 59.375 OrElse NumWidth = 70.375 Then
                                If GlassType = "LOW-E/ARGON" Then
                                    If FrameType = "NONE" OrElse FrameType = "NAIL FIN ONLY" Then
                                        bEligibleCriteria4 = True
                                    End If
                                End If
                            End If
                        End If

                        ' This second NUANCE configuration accepts clear glass as well as
                        ' LOW-E/ARGON, but only when FrameType is NONE. The first accepts NONE or
                        ' NAIL FIN ONLY.
                        If JamDepht = 7.25 AndAlso NumHeight = 81.1875 Then
                            If NumWidth = 59.375 OrElse NumWidth = 70.375 Then
                                If GlassType = "CLEAR" OrElse GlassType = "LOW-E/ARGON" Then
                                    If FrameType = "NONE" Then
                                        bEligibleCriteria4 = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            Next
        Next

        'Get Client Group
        Dim sClientGroup As String = GetClientGroup(oC)
        ' The branches are tested in order, so exactly one percentage of valDiscountNet is
        ' applied. Premium without this client group gives 6%, then intermediate gives 5%, then
        ' premium with the group gives 4%, and anything else that qualified gives 3%. Example: net
        ' 1000 with both premium and intermediate flags and the group RONA gives 50 (5%), because
        ' the 5% branch is tested before the 4% one.
        Dim bIsRona As Boolean = (sClientGroup = "RONA") OrElse (sClientGroup = "RDQC") OrElse (sClientGroup = "COUPA")

        'Now all mixed criteria are setup
        If bEligibleCriteria2 _
        OrElse bEligibleCriteria3 _
        OrElse bEligibleCriteria6 _
        OrElse bEligibleCriteria4 _
        Then 'BIG OR
            'New LOGIC
            If bEligibleCriteria4 AndAlso Not bIsRona Then
                'Require to override the %
                oC.AddDiscount("BOOKING", valDiscountNet * 6 / 100, True)
            ElseIf bEligibleCriteria3 Then
                'Add 5% regular discount
                oC.AddDiscount("BOOKING", valDiscountNet * 5 / 100, True)
            ElseIf bEligibleCriteria4 AndAlso bIsRona = True Then
                'Add 4% regular discount
                oC.AddDiscount("BOOKING", valDiscountNet * 4 / 100, True)
            Else
                'Add 3% regular discount
                oC.AddDiscount("BOOKING", valDiscountNet * 3 / 100, True)
            End If
        End If
    End Sub

    'return true if the item is a booking 2013 terrasse door
    Private Function IsBooking2013Terrasse(ByVal ow As Window) As Boolean
        Dim result As Boolean = False
        ' Or does not short-circuit, so all five width checks run even after one of them matches.
        ' The widths are passed as text.
        If ow.BaseProductType = ProductTypes.Door _
        AndAlso _
            (IsSlabCallWidth(ow, "29") _
            Or IsSlabCallWidth(ow, "32") _
            Or IsSlabCallWidth(ow, "34") _
            Or IsSlabCallWidth(ow, "35") _
            Or IsSlabCallWidth(ow, "36")) Then
            result = True
        End If
        Return result
    End Function

    Private Function RunGlassPricingGetTableByPriceBook(ByVal ow As Window) As String
        Dim strGlassPrice As String = ""
        ' Returns the same text for every window; ow is not read.
        strGlassPrice = CStr(598)
        Return strGlassPrice
    End Function

    Private Function GetUnansweredQuestionList(ByVal oc As VSACommon) As String
        Dim strList As String = ""

        For Each oWs As Windowset In oc.WindowSets
            For Each oW As Window In oWs.Windows
                For Each oQg As QuestionGroup In oW.QuestionGroups
                    For Each q As Question In oQg.Questions
                        ' Only hidden questions are listed. A visible unanswered question is
                        ' ignored.
                        If q.Visible = False AndAlso q.IsNotAnswered(True) Then
                            ' Each entry is one line, in the form "WID group : backend name",
                            ' ended by CRLF. An empty string means nothing matched.
                            strList &= oW.WID.ToString() & " " & oQg.Name & " : " & q.BackendName & vbCrLf
                        End If
                    Next
                Next
            Next
        Next
        Return strList
    End Function


    Private Function getColorList(ByVal oWsList As WindowSetList, ByVal doorSide As DoorSideEnum, ByVal filterList As List(Of String)) As List(Of String)
        Dim rList As New List(Of String)
        Try
            For Each oWs As Windowset In oWsList
                For Each oW As Window In oWs.Windows
                    For Each oQg As QuestionGroup In oW.QuestionGroups
                        ' Colors come from two sources. The first is the shared exterior and
                        ' interior color when "painted all same color" is chosen. The second is
                        ' the current answer of visible questions that offer a NO PAINT option.
                        If oQg.Name = qgCOLORFINISH Then
                            'Check Exterior door
                            If doorSide = DoorSideEnum.EXTERIOR OrElse doorSide = DoorSideEnum.BOTH Then
                                ' The literal is uppercased before the comparison, so it matches
                                ' only an uppercase backend name.
                                If CSSharedFunctions.GetAnswerBackendName(oW, qgCOLORFINISH, qCOLORFINISH_EXTERIORPAINTCOLOR) = "Exterior painted all same color".ToUpper Then
                                    Dim answerBackendName As String = CSSharedFunctions.GetAnswerBackendName(oW, qgCOLORFINISH, qCOLORFINISH_EXTERIORCOLOR)
                                    ' This value is added exactly as returned. The second source
                                    ' adds uppercased values, so the duplicate check here is
                                    ' case-sensitive against those.
                                    If Not rList.Contains(answerBackendName) Then rList.Add(answerBackendName)
                                End If
                            End If
                            'check Interior Door
                            If doorSide = DoorSideEnum.INTERIOR OrElse doorSide = DoorSideEnum.BOTH Then
                                If CSSharedFunctions.GetAnswerBackendName(oW, qgCOLORFINISH, qCOLORFINISH_INTERIORPAINTCOLOR) = "Interior painted all same color".ToUpper Then
                                    Dim answerBackendName As String = CSSharedFunctions.GetAnswerBackendName(oW, qgCOLORFINISH, qCOLORFINISH_INTERIORCOLOR)
                                    If Not rList.Contains(answerBackendName) Then rList.Add(answerBackendName)
                                End If
                            End If

                            For Each q As Question In oQg.Questions
                                If q.Visible Then
                                    For Each a As Answer In q.Answers
                                        ' Offering NO PAINT is what marks a question as a paint
                                        ' color question. The question's current answer is checked
                                        ' separately below.
                                        If a.BackendName.ToUpper = "NO PAINT" Then
                                            'ignore "No paint" depending of the door side 
                                            If (doorSide = DoorSideEnum.EXTERIOR AndAlso q.BackendName.ToUpper.Contains("EXTERIOR")) _
                                                OrElse (doorSide = DoorSideEnum.INTERIOR AndAlso q.BackendName.ToUpper.Contains("INTERIOR")) _
                                                OrElse (doorSide = DoorSideEnum.BOTH) Then
                                                Dim matchesFilter As Boolean = False
                                                ' A Nothing or empty filter accepts every question.
                                                ' Otherwise the question's backend name must contain
                                                ' at least one filter entry, compared without regard
                                                ' to case.
                                                If filterList Is Nothing OrElse filterList.Count = 0 Then
                                                    matchesFilter = True
                                                Else
                                                    For Each f As String In filterList
                                                        If q.BackendName.ToUpper.Contains(f.ToUpper) Then
                                                            matchesFilter = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                ' Blank answers and a chosen NO PAINT are skipped,
                                                ' and duplicates are compared in uppercase.
                                                If matchesFilter AndAlso Not String.IsNullOrEmpty(q.CurrentAnswerBackendName) AndAlso Not q.CurrentAnswerBackendName.ToUpper = "NO PAINT" AndAlso Not rList.Contains(q.CurrentAnswerBackendName.ToUpper) Then
                                                    rList.Add(q.CurrentAnswerBackendName.ToUpper)
                                                End If
                                            End If

                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                Next
            Next
        Catch ex As Exception

        End Try
        ' Any exception stops the walk early, and the colors gathered up to that point are still
        ' returned.
        Return rList
    End Function


    ''' <summary>
    ''' Returns the stored resale price when it is nonzero. Otherwise it derives a price from the
    ''' material cost, or returns 0 when both are zero, no row matches or any error occurs.
    ''' </summary>
    Private Function GetTrackpointPartResellValue(ByVal PartNumber As String) As Double
        ' this function would get the bar value by code and return it for the field if default value.... 
        Dim query As String = "SELECT MaterialCost,ResellPrice FROM ItemMasters where code = @code"
        Dim con As SqlConnection = Nothing
        Dim Value As Double = 0
        Try
            Dim _strConnectionString As String = CType(ParadigmPlusAppConfig, ParadigmPlusAppConfig).CenterpointConnectionString
            If _strConnectionString.ToUpper.Contains("WTSTEST") Then
                _strConnectionString = "server=10.12.23.22\fenmero;uid=FenmeroAdmin;pwd=<password>;database=StandardFENMERO"
            End If

            con = New SqlClient.SqlConnection(_strConnectionString)
            con.Open()

            Dim command As SqlClient.SqlCommand = New SqlClient.SqlCommand(query, con)
            ' The part number is sent as a parameter, not joined into the SQL text.
            command.Parameters.AddWithValue("@code", PartNumber)
            Dim ds As DataSet = New DataSet
            Dim dt As DataTable = Nothing
            Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(command)

            da.Fill(ds)

            If (Not ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
                dt = ds.Tables(0)
            End If

            Dim v1 As Double = 0
            Dim v2 As Double = 0
            If Not dt Is Nothing Then
                ' When several rows share the code, only the last row's values are kept.
                For Each dr As DataRow In dt.Rows
                    ' Commas become dots so that Val, which reads only the leading number with a
                    ' dot decimal, reads "12,5" as 12.5.
                    v1 = Val(dr(0).ToString().Replace(",", "."))
                    v2 = Val(dr(1).ToString().Replace(",", "."))
                Next
            End If
            dt = Nothing

            If v2 = 0 Then
                If v1 <> 0 Then
                    ' Adding 1 minus the fraction moves the cost to the next whole number. A value
                    ' that is already whole also rises by 1, so 12 becomes 13.
                    v1 = v1 + (1 - (v1 Mod 1))
                    v1 = v1 / 0.6
                    v1 = v1 + (1 - (v1 Mod 1))
                    ' Worked example: a cost of 12.3 becomes 13, then 13 / 0.6 = 21.67, which
                    ' rises to 22, and doubling gives a value of 44.
                    Value = Math.Round(v1 * 2, 0, MidpointRounding.ToEven)
                Else
                    Value = 0
                End If
            Else
                Value = v2
            End If
        Catch ex As Exception
        Finally
            ' The connection is closed and disposed only when it reached the Open state. Value
            ' keeps 0 when the lookup failed.
            If con IsNot Nothing AndAlso (con.State = ConnectionState.Open) Then
                con.Close()
                con.Dispose()
                con = Nothing
            End If
        End Try
        Return Value
    End Function


End Class
