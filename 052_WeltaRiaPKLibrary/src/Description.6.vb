' Derives an order product code, made of a two-digit category, a dash and a four-digit number, for
' a configuration of hinged or sliding doors held in a VSACommon. Each code builder walks every
' Window in ocommon.Windows. It reads the window's series ID, product type and answers in question
' groups such as unit type, parts and Garden. From these it sets flags like commodity,
' liquidation, service, preferred branding and bLowes, then picks the code through nested cases on
' series ID and those flags. Overrides near the end of each builder replace earlier choices, so
' the order of those final steps decides the result.
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.DataaccessInterface

Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Builds the hinged-door code in three stages. A pass over every window collects flags and the
    ''' door type. A pass over the recorded series IDs then picks the two-digit prefix and a base
    ''' number. A final block appends the four-digit part, or replaces the whole code for
    ''' liquidation, service or economy orders. The result can end in a bare dash when the door type
    ''' matches none of the listed categories.
    ''' </summary>
    Private Function SetConfigurationProductCodeHinge(ByVal ocommon As VSACommon) As String
        'Uses hard codes to test whether or not it is a hinge door or a replacement door.
        Dim strReturn As String = ""
        'Also, we need to map the doors from selections to IDs.
        Dim intTypeArray(ocommon.Windows.Count) As Integer
        ' Index into intTypeArray, advanced once per window. VB sizes the array by upper bound, so
        ' the slot after the last window stays 0, which matches no series case below.
        Dim intArrayMember As Integer = 0
        ' Upper-cased client group of the first window that yields a non-empty one. Only its LOWES
        ' and GENTEK text is tested below.
        Dim firstdoorid As String = ""
        'basic case statement gets us the product number, but there needs to
        'be other logic to adjust the product code for a re-order, financing, stock, etc
        Dim ProductCode As String = ""
        '04-MMMM		Separator.  Needs that little -
        '0 - Prefix.	Doesn't need to be there for a LOW order.
        '5 - Single Hinged Steel Doors (5055)
        '6 - Single Hinged Fiberglass Doors (5065)
        '3 - Sliding Patio Doors (5030)
        Dim bStock As Boolean = False
        ' Set when any window's branding answer is NUANCE or OMEGA. It selects the preferred
        ' branch for series 13.
        Dim bPreferred As Boolean = False
        Dim bStandardGlass As Boolean = False
        Dim bTransom As Boolean = False
        Dim bCommodity As Boolean = False
        Dim bEconomy As Boolean = False
        Dim bLiquidation As Boolean = False
        ' bLiquidation comes from a unit type other than Complete Unit, a part, or series 20 or
        ' 16, and it forces prefix 05. bLiquidationSelected comes from the explicit liquidation
        ' question and forces prefix 09 with base 80 or 90.
        Dim bLiquidationSelected As Boolean = False
        Dim bComplete As Boolean = True
        ' Base for the last two digits of double and across doors. The four-digit part is "30"
        ' followed by iBaseNumber plus the door type offset, so 50 with offset 1 gives 3051.
        Dim iBaseNumber As Integer = 50
        Dim sidepresent As Boolean = False
        ' Stays at the enum default until a window whose type name contains Door is seen, and with
        ' several such windows the last one wins. A name containing Side goes to sidecategory
        ' instead, because that test runs first.
        Dim doorcategory As ProductTypes = Nothing
        Dim sidecategory As ProductTypes = Nothing
        Dim bService As Boolean = False
        Dim bLowes As Boolean = False
        ' Each window adds its series ID to intTypeArray and may raise flags. Flags are only ever
        ' set to True here, so one window is enough to mark the whole order.
        For Each win As Window In ocommon.Windows
            intTypeArray(intArrayMember) = win.SeriesID
            'Product Type of the Window will determine door style.
            If win.ProductType.ToString.Contains("Side") Then
                sidecategory = win.ProductType
            ElseIf win.ProductType.ToString.Contains("Door") Then
                doorcategory = win.ProductType
            End If
            If IsTransom(win) Then
                bTransom = True
            End If
            ' The unit type question is looked up under the same key as its group. An answer other
            ' than Complete Unit marks the order as liquidation.
            Dim qg As QuestionGroup = win.QuestionGroups.Item(qgUNITTYPE)
            Dim q As Question = Nothing
            If Not qg Is Nothing Then
                q = qg.Questions.Item(qgUNITTYPE)
                Select Case q.CurrentAnswerBackendName
                    Case "Complete Unit"
                        'do nothing...
                    Case Else
                        bLiquidation = True
                End Select

            End If

            ' Parts always count as liquidation. When the part description question is visible,
            ' SERVICE in the part number or category, in any case, sets bService. A failure while
            ' reading those answers leaves bService unchanged.
            If win.ProductType = ProductTypes.Part Then
                bLiquidation = True

                If Not win.QuestionGroups.Item(qgPARTS) Is Nothing Then
                    If Not win.QuestionGroups.Item(qgPARTS).Questions.Item("Part_PTODesc") Is Nothing Then
                        If win.QuestionGroups.Item(qgPARTS).Questions.Item("Part_PTODesc").Visible = True Then
                            Dim partnumber As String = ""
                            Dim partcategory As String = ""
                            Try
                                partnumber = win.QuestionGroups.Item(qgPARTS).Questions.Item("Part Number").CurrentStringValue
                                partcategory = win.QuestionGroups.Item(qgPARTS).Questions.Item("Part Category").CurrentStringValue
                                If partnumber.ToUpper.Contains("SERVICE") Or partcategory.ToUpper.Contains("SERVICE") Then
                                    bService = True
                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    End If
                End If

            End If


            ' Product Branding is read from the same unit type group, reusing q. CLASSIC and any
            ' other value leave bPreferred as it was.
            If Not qg Is Nothing Then
                q = qg.Questions.Item("Product Branding")
                If Not q Is Nothing Then

                    Select Case q.CurrentAnswerBackendName.ToUpper
                        Case "NUANCE", "OMEGA"
                            bPreferred = True
                        Case "CLASSIC"
                    End Select
                End If
            End If
            ' Only the first non-empty client group is kept, so an empty result lets the next
            ' window try again.
            If firstdoorid = "" Then
                firstdoorid = CSSharedFunctions.GetClientGroup(win).ToUpper
            End If
            intArrayMember = intArrayMember + 1
        Next
        ' These order-wide checks run once, after the per-window pass. IsCommodity and
        ' IsLiquidation scan all windows themselves.
        bStock = IsPreferedSelection(ocommon)  ' Items stocked in a specific factory awaiting an order.
        bStandardGlass = IsStandardGlassSelection(ocommon)
        bCommodity = IsCommodity(ocommon)
        bEconomy = CSSharedFunctions.isThisAHingeEconomyDoor(ocommon)
        bLiquidationSelected = IsLiquidation(ocommon)
        ' bLowes ends True only for a country containing US whose client group contains neither
        ' LOWES nor GENTEK. ToUpper makes the country test case-insensitive.
        If ocommon.clientInfo.Country.ToString.ToUpper.Contains("US") Then
            bLowes = True
        End If
        If firstdoorid.Contains("LOWES") And bLowes = True Then
            bLowes = False
        ElseIf firstdoorid.Contains("GENTEK") And bLowes = True Then
            bLowes = False
        End If

        ' Series IDs are read in window order, and the first 13 or 14 ends the loop, so that
        ' window decides the prefix and base. Series 20 and 16 do not stop the loop. Example:
        ' series 13 with preferred branding, not commodity and not stock but standard glass, gives
        ' prefix 07 and base 70.
        For i As Integer = 0 To intTypeArray.Length - 1
            Select Case intTypeArray(i)
                ' Series 13 branches first on preferred branding. Commodity outranks stock, which
                ' outranks standard glass. The base is 90 for stock, 70 for preferred commodity or
                ' preferred standard glass, and 50 otherwise.
                Case 13
                    If bPreferred Then
                        If bCommodity Then
                            ProductCode = "09"
                            iBaseNumber = 70
                        Else
                            If bStock Then
                                ProductCode = "08"
                                iBaseNumber = 90
                            ElseIf bStandardGlass Then
                                ProductCode = "07"
                                iBaseNumber = 70
                            Else
                                ProductCode = "08"
                                iBaseNumber = 50
                            End If
                        End If
                    Else
                        If bCommodity Then
                            ProductCode = "09"
                            iBaseNumber = 50
                        Else
                            If bStock Then
                                ProductCode = "06"
                                iBaseNumber = 90
                            ElseIf bStandardGlass Then
                                ' With standard glass, a transom keeps the series prefix 06 rather
                                ' than switching to 07.
                                If bTransom Then
                                    ProductCode = "06"
                                    iBaseNumber = 50
                                Else
                                    ProductCode = "07"
                                    iBaseNumber = 50
                                End If
                            Else
                                ProductCode = "06"
                                iBaseNumber = 50
                            End If
                        End If
                    End If
                    Exit For
                ' Series 14 follows the non-preferred series 13 rules with prefix 05 in place of
                ' 06. Branding is not consulted.
                Case 14
                    If bCommodity Then
                        ProductCode = "09"
                        iBaseNumber = 50
                    Else
                        If bStock Then
                            ProductCode = "05"
                            iBaseNumber = 90
                        ElseIf bStandardGlass Then
                            If bTransom Then
                                ProductCode = "05"
                                iBaseNumber = 50
                            Else
                                ProductCode = "07"
                                iBaseNumber = 50
                            End If
                        Else
                            ProductCode = "05"
                            iBaseNumber = 50
                        End If
                    End If
                    Exit For
                ' These series set prefix 05 and liquidation without exiting, so a later 13 or 14
                ' can still change the base number. The prefix is forced back to 05 just after the
                ' loop.
                Case 20 'Thermo
                    ProductCode = "05"

                    bLiquidation = True
                Case 16
                    ProductCode = "05"
                    bLiquidation = True
            End Select
        Next
        ' Liquidation overrides whatever prefix the series pass chose.
        If bLiquidation Then ProductCode = "05"
        ' An explicitly selected liquidation then wins with prefix 09 and base 80, or 90 when
        ' client info exists and bLowes is True. Example: no window set bLiquidation, bLowes is
        ' False and the door is double-double, so the code is 09-3084.
        If bLiquidationSelected Then
            iBaseNumber = 80
            If Not ocommon.clientInfo Is Nothing Then
                If bLowes = False Then
                Else
                    iBaseNumber = 90
                End If
            End If
            ProductCode = "09"
        End If
        ProductCode = ProductCode & "-"
        ' Non-liquidation orders take the number from the door layout. With no client info the
        ' number is 3061.
        If bLiquidation = False Then
            If Not ocommon.clientInfo Is Nothing Then
                ' When bLowes is False, double and across layouts get 30 plus base plus offset.
                ' Slab-only, part and None types get 3061. Any other type adds nothing, which
                ' leaves the code ending in a dash.
                If bLowes = False Then
                    Select Case doorcategory
                        Case ProductTypes.Dbl_Hinged_Active_Leaf, ProductTypes.Dbl_Hinged_Inactive_Leaf, ProductTypes.Dbl_Dbl_Hinged_Active_Leaf, ProductTypes.Dbl_Dbl_Hinged_Inactive_Leaf, ProductTypes.Dbl_EL_Dbl_Hinged_Inactive_Leaf, ProductTypes.across_active_leaf, ProductTypes.across_inactive_leaf
                            ' The helper returns -99 only for types outside its double and across
                            ' cases, and that value falls back to 3061.
                            Dim iDoorType As Integer = setConfigurationProductCodeHinge_DoorTypeCode(doorcategory, ocommon)
                            If iDoorType = -99 Then ProductCode = ProductCode & "3061" Else ProductCode = ProductCode & "30" & (iBaseNumber + iDoorType).ToString
                        Case Else
                            If doorcategory = ProductTypes.Slab_Only_Unit Then
                                ProductCode = ProductCode & "3061"
                            ElseIf doorcategory = ProductTypes.Part Then
                                ProductCode = ProductCode & "3061"
                            ElseIf doorcategory = ProductTypes.None Then
                                ProductCode = ProductCode & "3061"
                            Else
                                ProductCode = ProductCode & ""
                            End If
                    End Select
                Else
                    ' When bLowes is True the number is fixed at 3055. The exception is an
                    ' explicitly selected liquidation, which applies the same layout rules with
                    ' the base of 90 set above.
                    If bLiquidationSelected = False Then
                        ProductCode = ProductCode & "3055"
                    Else
                        Select Case doorcategory
                            Case ProductTypes.Dbl_Hinged_Active_Leaf, ProductTypes.Dbl_Hinged_Inactive_Leaf, ProductTypes.Dbl_Dbl_Hinged_Active_Leaf, ProductTypes.Dbl_Dbl_Hinged_Inactive_Leaf, ProductTypes.Dbl_EL_Dbl_Hinged_Inactive_Leaf, ProductTypes.across_active_leaf, ProductTypes.across_inactive_leaf

                                Dim iDoorType As Integer = setConfigurationProductCodeHinge_DoorTypeCode(doorcategory, ocommon)
                                If iDoorType = -99 Then ProductCode = ProductCode & "3061" Else ProductCode = ProductCode & "30" & (iBaseNumber + iDoorType).ToString
                            Case Else
                                If doorcategory = ProductTypes.Slab_Only_Unit Then
                                    ProductCode = ProductCode & "3061"
                                ElseIf doorcategory = ProductTypes.Part Then
                                    ProductCode = ProductCode & "3061"
                                ElseIf doorcategory = ProductTypes.None Then
                                    ProductCode = ProductCode & "3061"
                                Else
                                    ProductCode = ProductCode & ""
                                End If
                        End Select
                    End If

                End If
            Else
                ProductCode = ProductCode & "3061"
            End If


        Else
            'priced components of a liquidation do NOT follow the original ordering system.  Therefore, their product code cannot be relied
            'upon to be correct.  Therefore, I shall discard it, and produce our own.
            ProductCode = ProductCode & "3061"
            ' A service part replaces the whole code, prefix included, with 01-5089.
            If bService Then
                ProductCode = "01-5089"
            End If
        End If
        ' Economy doors are checked last, so 10-3050 overrides every code built above, liquidation
        ' and service included.
        If bEconomy Then
            ProductCode = "10-3050"
        End If

        strReturn = ProductCode
        Return strReturn

    End Function
    ''' <summary>
    ''' Maps a double or across door type to the offset added to iBaseNumber. The offset is 0 or 2
    ''' when the order holds a single window, 1 or 3 when it holds more, and 4 for double-double
    ''' types regardless of count. Any other type gives -99.
    ''' </summary>
    Private Function setConfigurationProductCodeHinge_DoorTypeCode(ByVal atype As ProductTypes, ByVal oCommon As VSACommon) As Integer
        'Returns the code for the door type.
        Dim iReturn As Integer = -99
        Select Case atype
            Case ProductTypes.Dbl_Hinged_Active_Leaf, ProductTypes.Dbl_Hinged_Inactive_Leaf
                If oCommon.Windows.Count = 1 Then
                    iReturn = 0
                Else
                    iReturn = 1
                End If
            Case ProductTypes.Dbl_Dbl_Hinged_Active_Leaf, ProductTypes.Dbl_Dbl_Hinged_Inactive_Leaf
                iReturn = 4
            Case ProductTypes.across_active_leaf, ProductTypes.across_inactive_leaf, ProductTypes.Dbl_EL_Dbl_Hinged_Inactive_Leaf
                If oCommon.Windows.Count = 1 Then
                    iReturn = 2
                Else
                    iReturn = 3
                End If
        End Select
        setConfigurationProductCodeHinge_DoorTypeCode = iReturn

    End Function

    ''' <summary>
    ''' Looks up fixed pairs: 05-308n becomes 07-305n and 06-308n becomes 07-306n, for n from 0 to
    ''' 3, and 06-3070 becomes 07-3070.
    ''' </summary>
    Private Function HingeProductCodeReplacer(ByVal Input As String, ByVal ClientExtraField5 As String) As String
        Dim bTestFailed As Boolean = True
        Dim ReturnString As String = ""
        Select Case Input
            Case "05-3080"
                ReturnString = "07-3050"
            Case "05-3081"
                ReturnString = "07-3051"
            Case "05-3082"
                ReturnString = "07-3052"
            Case "05-3083"
                ReturnString = "07-3053"
            Case "06-3080"
                ReturnString = "07-3060"
            Case "06-3081"
                ReturnString = "07-3061"
            Case "06-3082"
                ReturnString = "07-3062"
            Case "06-3083"
                ReturnString = "07-3063"
            Case "06-3070"
                ReturnString = "07-3070"
        End Select
        ' An empty ReturnString marks no match, so any other input, including an empty one, is
        ' handed back unchanged.
        If ReturnString <> "" Then
            Return ReturnString
        End If
        Return Input

    End Function

    ''' <summary>
    ''' True when any window's product type name contains SLIDING, in any case. A missing or empty
    ''' window collection gives False.
    ''' </summary>
    Private Function IsThisASliderDoor(ByVal oCommon As VSACommon) As Boolean
        Dim bReturn As Boolean = False
        If Not oCommon.Windows Is Nothing Then
            If oCommon.Windows.Count > 0 Then
                Dim win As Window
                For Each win In oCommon.Windows
                    If win.ProductType.ToString.ToUpper.Contains("SLIDING") Then
                        bReturn = True
                    End If
                Next
            End If
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' True when any window is one of five double-hinged types or a commodity door. Across leaf
    ''' types do not count. The loop keeps going after a match, but the result cannot change back.
    ''' </summary>
    Private Function IsThisAHingeDoor(ByVal oCommon As VSACommon) As Boolean
        Dim bReturn As Boolean = False
        Dim win As Window

        For Each win In oCommon.Windows
            Select Case win.ProductType
                Case ProductTypes.Dbl_Hinged_Active_Leaf
                    bReturn = True
                Case ProductTypes.Dbl_Hinged_Inactive_Leaf
                    bReturn = True
                Case ProductTypes.Dbl_Dbl_Hinged_Active_Leaf
                    bReturn = True
                Case ProductTypes.Dbl_EL_Dbl_Hinged_Inactive_Leaf
                    bReturn = True
                Case ProductTypes.Dbl_Dbl_Hinged_Inactive_Leaf
                    bReturn = True
                Case ProductTypes.Commodity_Door
                    bReturn = True
            End Select
        Next
        Return bReturn
    End Function

    ''' <summary>
    ''' True when at least one window has the Part product type. An empty collection gives False.
    ''' </summary>
    Private Function IsThisAPart(ByVal oCommon As VSACommon) As Boolean
        Dim bReturn As Boolean = False
        Dim win As Window
        For Each win In oCommon.Windows
            Select Case win.ProductType
                Case ProductTypes.Part
                    bReturn = True
            End Select
        Next
        Return bReturn
    End Function

    ''' <summary>
    ''' True when any window has series ID 20, the series the hinge builder treats as liquidation.
    ''' </summary>
    Private Function IsThisAThermo(ByVal oCommon As VSACommon) As Boolean
        Dim bReturn As Boolean = False
        Dim win As Window
        For Each win In oCommon.Windows
            If win.SeriesID = 20 Then
                bReturn = True
            End If
        Next
        Return bReturn
    End Function

    ''' <summary>
    ''' True when any window's unit type group has a visible liquidation question answered YES, in
    ''' any case. A hidden or unanswered question is skipped, and the first match ends the scan.
    ''' </summary>
    Private Function IsLiquidation(ByVal oCommon As VSACommon) As Boolean

        Dim bReturn As Boolean = False
        Dim win As Window
        For Each win In oCommon.Windows
            Dim qg As QuestionGroup = win.QuestionGroups.Item(qgUNITTYPE)
            If Not qg Is Nothing Then
                Dim q As Question = qg.Questions.Item(qUNITTYPE_LIQUIDATION)
                If Not q Is Nothing Then
                    If q.Visible = True Then
                        ' CurrentAnswer is checked before its backend name is read.
                        If Not q.CurrentAnswer Is Nothing Then
                            If q.CurrentAnswerBackendName.ToUpper = "YES" Then
                                bReturn = True
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return bReturn
    End Function
    ''' <summary>
    ''' True when any window is a slab-only unit.
    ''' </summary>
    Private Function IsThisASlabOnly(ByVal oCommon As VSACommon) As Boolean
        Dim bReturn As Boolean = False
        Dim win As Window
        For Each win In oCommon.Windows
            Select Case win.ProductType
                Case ProductTypes.Slab_Only_Unit
                    bReturn = True
            End Select
        Next
        Return bReturn
    End Function
    ''' <summary>
    ''' Starts True and turns False at the first window of any type other than an inactive
    ''' double-hinged leaf. It is therefore True only when every window is such a leaf, and also
    ''' when there are no windows.
    ''' </summary>
    Private Function IsThisASidelite(ByVal oCommon As VSACommon) As Boolean
        Dim bReturn As Boolean = True
        Dim win As Window
        For Each win In oCommon.Windows

            Select Case win.ProductType
                Case ProductTypes.Dbl_Hinged_Inactive_Leaf
                Case Else
                    bReturn = False
            End Select
        Next
        Return bReturn
    End Function
    ''' <summary>
    ''' Builds the sliding-door code as doorcategorycode, a dash and a four-digit number. A pass
    ''' over the windows picks the pricing window, the brand and model text, and the commodity and
    ''' service flags. The pricing window's series ID then chooses category and number. Commodity
    ''' service and then liquidation override that result in turn.
    ''' </summary>
    Private Function SetConfigurationProductCodeSlider(ByVal ocommon As VSACommon) As String

        'hard codes to test whether or not it is a sliding door.
        'basic case statement gets us the product number, but there needs to
        'be other logic to adjust the product code for a re-order, financing, stock, etc
        Dim strSliderProd As String = ""
        ' swin starts as the first window and moves to the last window whose series is not 16. If
        ' every window is series 16, the first one is kept.
        Dim swin As Window = Nothing
        If ocommon.Windows.Count > 0 Then
            swin = ocommon.Windows.Item(0)
        End If
        Dim branding As String = ""
        Dim doorcategorycode As String = ""
        ' Starts as the first window's series name in upper case. It is replaced by NUANCE, OMEGA
        ' or CLASSIC when a branding answer contains one. The STYL test for series 4 and 22
        ' therefore sees the series name only when no branding answer matched.
        Dim firstdoorid As String = ocommon.Windows.Item(0).SeriesName.ToString.ToUpper
        ' Set when any window's Garden door model is something other than exactly Full Glass. It
        ' is never reset, so one such window is enough.
        Dim ensideok As Boolean = False
        Dim ClientGroup As String = ""
        Dim bCommodity As Boolean = False
        Dim bService As Boolean = False

        If Not swin Is Nothing Then
            For Each win As Window In ocommon.Windows
                If win.SeriesID <> 16 Then
                    swin = win  'USE THIS WINDOW TO PRICE TO
                End If

                Dim qgUnit As QuestionGroup = win.QuestionGroups.Item(qgUNITTYPE)
                Dim qUnitType As Question = Nothing
                If Not qgUnit Is Nothing Then
                    qUnitType = qgUnit.Questions.Item(qgUNITTYPE)
                End If

                If Not qUnitType Is Nothing Then
                    ' Any unit type other than Complete Unit, or a part, marks the order as
                    ' commodity, and the flag stays set for the rest of the scan.
                    If qUnitType.CurrentAnswerBackendName <> "Complete Unit" Then
                        bCommodity = True
                    End If
                End If
                If win.ProductType = ProductTypes.Part Then
                    bCommodity = True

                End If
                If Not qgUnit Is Nothing Then
                    qUnitType = qgUnit.Questions.Item("Product Branding")
                End If

                If Not qUnitType Is Nothing Then
                    ' These tests run in order on the same answer, so a name containing more than
                    ' one brand keeps the last match. A later window's branding also replaces an
                    ' earlier one.
                    If qUnitType.CurrentAnswerBackendName.ToUpper.Contains("NUANCE") Then
                        firstdoorid = "NUANCE"
                    End If
                    If qUnitType.CurrentAnswerBackendName.ToUpper.Contains("OMEGA") Then
                        firstdoorid = "OMEGA"
                    End If
                    If qUnitType.CurrentAnswerBackendName.ToUpper.Contains("CLASSIC") Then
                        firstdoorid = "CLASSIC"
                    End If


                End If
                If Not win.QuestionGroups.Item("Garden") Is Nothing Then
                    If Not win.QuestionGroups.Item("Garden").Questions.Item("Door Model") Is Nothing Then
                        ' branding is upper-cased and holds the last non-empty door model seen.
                        ' The Full Glass test compares the answer as stored.
                        If win.QuestionGroups.Item("Garden").Questions.Item("Door Model").CurrentAnswerBackendName <> "" Then
                            branding = win.QuestionGroups.Item("Garden").Questions.Item("Door Model").CurrentAnswerBackendName.ToString.ToUpper
                            If Not win.QuestionGroups.Item("Garden").Questions.Item("Door Model").CurrentAnswerBackendName = "Full Glass" Then
                                ensideok = True
                            End If

                        End If
                    End If

                End If


                If ClientGroup = "" Then
                    ClientGroup = CSSharedFunctions.GetClientGroup(win).ToUpper
                End If


                ' Service parts are only looked for once bCommodity is True, which this window or
                ' an earlier one may have set. Read failures are swallowed.
                If bCommodity = True Then
                    If Not win.QuestionGroups.Item(qgPARTS) Is Nothing Then
                        If Not win.QuestionGroups.Item(qgPARTS).Questions.Item("Part_PTODesc") Is Nothing Then
                            If win.QuestionGroups.Item(qgPARTS).Questions.Item("Part_PTODesc").Visible = True Then
                                Dim partnumber As String = ""
                                Dim partcategory As String = ""
                                Try
                                    partnumber = win.QuestionGroups.Item(qgPARTS).Questions.Item("Part Number").CurrentStringValue
                                    partcategory = win.QuestionGroups.Item(qgPARTS).Questions.Item("Part Category").CurrentStringValue
                                    If partnumber.ToUpper.Contains("SERVICE") Or partcategory.ToUpper.Contains("SERVICE") Then
                                        bService = True
                                    End If

                                Catch ex As Exception
                                End Try

                            End If

                        End If
                    End If

                End If
            Next
        End If
        Dim bLowes As Boolean = False
        Dim ProductCode As String = ""

        ' Same bLowes rule as the hinge builder, except spaces are removed from the country and
        ' the US test is case-sensitive.
        If ocommon.clientInfo.Country.ToString.Replace(" ", "").Contains("US") Then
            bLowes = True
        End If
        If ClientGroup.Contains("LOWES") And bLowes = True Then
            bLowes = False
        ElseIf ClientGroup.Contains("GENTEK") And bLowes = True Then
            bLowes = False
        End If

        ' A series not listed here leaves both parts empty, so the result is just a dash unless
        ' liquidation applies. In every listed series, commodity orders get number 3061.
        Select Case swin.SeriesID
            Case 1
                doorcategorycode = "01"
                If bCommodity Then
                    ProductCode = "3061"

                Else
                    If bLowes = False Then
                        ProductCode = "3010"
                    Else
                        ProductCode = "3020"
                    End If

                End If

            Case 2
                doorcategorycode = "02"
                If bCommodity Then
                    ProductCode = "3061"
                Else
                    ' branding is already upper case, so the literal is upper-cased too before the
                    ' contains test.
                    If branding.Contains("Eclispe".ToUpper) Then
                        If bLowes = True Then
                            ProductCode = "3053"
                        Else
                            ProductCode = "3043"
                        End If

                    Else
                        If bLowes = True Then
                            ProductCode = "3054"
                        Else
                            ProductCode = "3044"
                        End If

                    End If
                End If
            ' Series 23 is keyed on the brand. NUANCE and OMEGA use category 04, with the number
            ' chosen by PLUS or DELUXE in the door model. Any other value follows the series 2
            ' rules.
            Case 23
                Select Case firstdoorid
                    Case "NUANCE"
                        doorcategorycode = "04"
                        If bCommodity Then
                            ProductCode = "3061"
                        Else
                            If branding.Contains("PLUS") Then
                                ProductCode = "3080"
                            Else
                                ProductCode = "3079"
                            End If

                        End If
                    Case "OMEGA"
                        doorcategorycode = "04"
                        If bCommodity Then
                            ProductCode = "3061"
                        Else
                            If branding.Contains("DELUXE") Then
                                ProductCode = "3089"
                            Else
                                ProductCode = "3090"
                            End If
                        End If

                    Case Else
                        doorcategorycode = "02"

                        If bCommodity Then
                            ProductCode = "3061"
                        Else
                            If branding.Contains("Eclispe".ToUpper) Then
                                If bLowes = True Then
                                    ProductCode = "3053"
                                Else
                                    ProductCode = "3043"
                                End If

                            Else
                                If bLowes = True Then
                                    ProductCode = "3054"
                                Else
                                    ProductCode = "3044"
                                End If

                            End If
                        End If

                End Select
            ' Series 4 and 22 pick the number by STYL in firstdoorid first, then by ensideok, and
            ' bLowes adds 10 in each case. Example: no STYL, a model other than Full Glass and
            ' bLowes False give 02-3041.
            Case 4, 22

                doorcategorycode = "02"
                If bCommodity Then
                    ProductCode = "3061"
                Else
                    If firstdoorid.ToUpper.Contains("STYL") Then
                        If bLowes = True Then
                            ProductCode = "3052"
                        Else
                            ProductCode = "3042"
                        End If
                    Else
                        If ensideok Then
                            If bLowes = True Then
                                ProductCode = "3051"
                            Else
                                ProductCode = "3041"
                            End If
                        Else
                            If bLowes = True Then
                                ProductCode = "3050"
                            Else
                                ProductCode = "3040"
                            End If

                        End If
                    End If
                End If


            ' Series 5 and 21 use category 03, or 04 for NUANCE and OMEGA even on commodity
            ' orders. The last digit rises by one when ensideok is set, and bLowes adds 10.
            Case 5, 21
                doorcategorycode = "03"
                If bCommodity Then
                    ProductCode = "3061"
                    Select Case firstdoorid
                        Case "NUANCE", "OMEGA"
                            doorcategorycode = "04"

                    End Select
                Else
                    Select Case firstdoorid
                        Case "NUANCE"

                            doorcategorycode = "04"
                            If ensideok Then
                                If bLowes = True Then
                                    ProductCode = "3086"
                                Else
                                    ProductCode = "3076"   'Deluxe w/ Stunning Glass
                                End If

                            Else
                                If bLowes = True Then
                                    ProductCode = "3085"
                                Else
                                    ProductCode = "3075"
                                End If
                            End If
                        Case "OMEGA"

                            doorcategorycode = "04"
                            If ensideok Then
                                If bLowes = True Then
                                    ProductCode = "3088"
                                Else
                                    ProductCode = "3078"
                                End If
                            Else
                                If bLowes = True Then
                                    ProductCode = "3087"
                                Else
                                    ProductCode = "3077"
                                End If
                            End If
                        Case Else
                            If bLowes = True Then
                                If ensideok Then
                                    ProductCode = "3081"

                                Else
                                    ProductCode = "3080"

                                End If
                            Else
                                If ensideok Then
                                    ProductCode = "3071"
                                Else
                                    ProductCode = "3070"
                                End If
                            End If
                    End Select
                End If
            ' Series 6 reuses the series 23 numbers for NUANCE and OMEGA. Other brands get 3082 or
            ' 3072, by bLowes, when the model contains SELECT, and 3073 otherwise.
            Case 6
                doorcategorycode = "03"
                If bCommodity Then
                    ProductCode = "3061"
                    Select Case firstdoorid
                        Case "NUANCE", "OMEGA"
                            doorcategorycode = "04"

                    End Select
                Else

                    Select Case firstdoorid
                        Case "NUANCE"
                            doorcategorycode = "04"
                            If branding.Contains("PLUS") Then
                                ProductCode = "3080"
                            Else
                                ProductCode = "3079"
                            End If


                        Case "OMEGA"
                            doorcategorycode = "04"
                            If branding.Contains("DELUXE") Then
                                ProductCode = "3089"
                            Else
                                ProductCode = "3090"
                            End If

                        Case Else
                            If branding.Contains("SELECT") Then
                                If bLowes = True Then
                                    ProductCode = "3082"
                                Else
                                    ProductCode = "3072"
                                End If
                            Else
                                ProductCode = "3073"
                            End If

                    End Select
                End If
            ' Series 18 gives 3015 whether or not bLowes is set.
            Case 18
                doorcategorycode = "01"
                If bCommodity Then
                    ProductCode = "3061"
                Else
                    'this is a lower product
                    If bLowes = False Then
                        ProductCode = "3015"
                    Else
                        ProductCode = "3015"
                    End If

                End If

            ' Series 19 and 24 stay in category 02, and only NUANCE changes the number, to 3046.
            Case 19, 24
                doorcategorycode = "02"
                If bCommodity Then
                    ProductCode = "3061"
                Else
                    Select Case firstdoorid
                        Case "NUANCE"
                            ProductCode = "3046"

                        Case Else
                            ProductCode = "3045"
                    End Select
                End If


        End Select
        ' A commodity order with a service part replaces both parts with 01-5088.
        If bCommodity And bService Then
            ProductCode = "5088"
            doorcategorycode = "01"
        End If
        strSliderProd = doorcategorycode & "-" & ProductCode
        ' Liquidation is checked last and replaces the whole code with 04-3098, or 04-3099 when
        ' bLowes is True.
        If IsLiquidation(ocommon) Then
            If bLowes = False Then
                strSliderProd = "04-3098"
            Else
                strSliderProd = "04-3099"
            End If

        End If
        Return strSliderProd
    End Function
    ''' <summary>
    ''' True when any window's unit type group holds a Commodity Door question whose answer is
    ''' exactly one of four program names. Setting i to the count ends the For loop after the first
    ''' match.
    ''' </summary>
    Private Function IsCommodity(ByVal oC As VSACommon) As Boolean
        Dim bReturn As Boolean = False
        For i As Integer = 0 To oC.Windows.Count - 1
            If Not oC.Windows(i).QuestionGroups.Item(qgUNITTYPE) Is Nothing AndAlso Not oC.Windows(i).QuestionGroups.Item(qgUNITTYPE).Questions.Item("Commodity Door") Is Nothing Then
                If oC.Windows(i).QuestionGroups.Item(qgUNITTYPE).Questions.Item("Commodity Door").CurrentAnswerBackendName = "Commodity Door" Then
                    i = oC.Windows.Count
                    bReturn = True

                ElseIf oC.Windows(i).QuestionGroups.Item(qgUNITTYPE).Questions.Item("Commodity Door").CurrentAnswerBackendName = "Promo Plus" Then
                    i = oC.Windows.Count
                    bReturn = True

                ElseIf oC.Windows(i).QuestionGroups.Item(qgUNITTYPE).Questions.Item("Commodity Door").CurrentAnswerBackendName = "Commodity Stock Program ON" Then
                    i = oC.Windows.Count
                    bReturn = True
                ElseIf oC.Windows(i).QuestionGroups.Item(qgUNITTYPE).Questions.Item("Commodity Door").CurrentAnswerBackendName = "Commodity Stock Program QC" Then
                    i = oC.Windows.Count
                    bReturn = True
                End If
            End If
        Next
        Return bReturn
    End Function


End Class
