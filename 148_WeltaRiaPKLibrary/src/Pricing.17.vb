' Prices glass and door options for the Pricing partial class by combining values read from a
' window with rate rows pulled from the attributes table through FillAttributeDataset. The Robover
' glass price reads the window's glass data and classifies it. It then picks a shape-cut charge
' and looks up a per-square-metre rate, trying the full code first and then a thickness-column
' fallback, before applying minimum area, shape and oversize adjustments. Rate lookups return
' 999999 when they find nothing usable, and the glass price keeps that value as a floor so an
' unpriced item stays at or above it. The shelf-cover helpers move their ByRef arguments to the
' first table row that meets thickness, length or area thresholds, and leave them unchanged
' otherwise. Smaller helpers check price-mod flags, caller access, list-only security, slab stock
' and steel slab upcharges.
Imports System.Math
Imports WeltaRia
Imports WeltaRia.Apps
Imports WeltaRia.Data

Imports WeltaRia.Data.DatabaseAccess

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

#Region "CONSTANT DECLARATIONS"

#End Region

#Region "ROBOVER ATTRIBUTES"

    ''' <summary>
    ''' Result is area times rate, rounded to 2 decimals, plus the shape cut, plus the oversize
    ''' percentage of that sum. Example: 0.5 m² at rate 100 gives 50; an SGIP hexagon with type
    ''' below 300 adds 25 for 75; with height 1000 and width 150, 1000*0.2=200 exceeds 150, so 15%
    ''' adds 11.25 for 86.25. A 999999 rate yields 999999 plus shape and surcharge, never less.
    ''' </summary>
    Private Function GetRoboverGlassPricing(ByVal ow As WeltaRia.Window) As Single
        'Selects the most appropriate roboverre glass selcet and returns its price per msq
        'BIG NOTE: ShapeCut must be calculated on the spot as Robover Glass is only glas that does not correspond to spech
        'so Robover Glass Pr msq is calculated from whole walefur SKU width and NOT actual glass with
        'Cut the glass must also correspond to IGP as it needs to be coppyed to Front Glass section as well
        Dim igpGlassH As Single
        Dim igpglassW As Single
        Dim RoboverGlassPrice As Single = 999999
        Dim glassName As String = ""
        Dim robover_Glass_Type As CSSharedFunctions.Robover_Glass_Type
        Dim Annealed As Object = ""
        Dim GlassHeat As Object = ""
        Dim PresetToFCPerson As Object = ""
        Dim GlassThickness As Integer = 3
        Dim glassExtraValue As Single
        Dim topShape As String = ""
        Dim isRboverGalssShape As Boolean

        ' Fills the ByRef locals declared above (name, heat, annealed, preset, IGP height and
        ' width, thickness, extra value, top shape); every step below reads them.
        Call FillGlassDataByWindow(ow, glassName, GlassHeat, Annealed, PresetToFCPerson, igpGlassH, igpglassW, GlassThickness, glassExtraValue, topShape)

        'ONLY GIVE ROBOVER GET THICKNESS IF IS NOT PICTURE
        isRboverGalssShape = False
        ' The >= 300 tests in the shape cases split each shape charge into two tiers by this
        ' enum's numeric value.
        robover_Glass_Type = CSSharedFunctions.GetROBOVER_Glass_Type(glassName, GlassHeat, Annealed, PresetToFCPerson)

        Dim ShapeCutPricing As Single = 0

        'SHAPE OVERRIDES
        If ow.ProductType = WeltaRia.ProductTypes.SGIP Then
            'SGIP ShapeCuts                      
            Select Case ow.Shape
                ' Rectangle adds no cut charge, and any shape not listed here also leaves
                ' ShapeCutPricing at 0.
                Case WeltaRia.WindowTypes.Rectangle 'Rect
                Case WeltaRia.WindowTypes.Hexagon 'Hix    
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 40
                    Else
                        ShapeCutPricing = 25
                    End If
                Case WeltaRia.WindowTypes.Octagon 'Octag
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 88    '48 + 40 Cut 
                    Else
                        '2-9
                        ShapeCutPricing = 55    'SheetPr - 30
                    End If
                Case WeltaRia.WindowTypes.OctagonSquare, WeltaRia.WindowTypes.OctagonSquareRecycledSlab 'OctSq
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 40
                    Else
                        ShapeCutPricing = 25
                    End If
                Case WeltaRia.WindowTypes.Arch 'Arch
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 64
                    Else
                        ShapeCutPricing = 40
                    End If
                Case WeltaRia.WindowTypes.Oval 'Oval
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72
                    Else
                        ShapeCutPricing = 45
                    End If
                Case WeltaRia.WindowTypes.Circle, WeltaRia.WindowTypes.Diamond
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72
                    Else
                        ShapeCutPricing = 45
                    End If
                Case WeltaRia.WindowTypes.Trapezoid, WeltaRia.WindowTypes.Triangle, WeltaRia.WindowTypes.Elliptical
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72
                    Else
                        ShapeCutPricing = 45
                    End If

            End Select '(Shape)

        Else
            'TopShape overrides            

            Select Case topShape
                ' Non-SGIP products are charged by the top-shape text instead; only these exact
                ' uppercase strings match, anything else adds nothing.
                Case "HALFMOON"
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72   '48 + 20   +4 cut
                    Else
                        ShapeCutPricing = 45    'Sheetpr + 20
                    End If
                Case "OVAL"
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72    '48 + 20 + cut
                    Else
                        ShapeCutPricing = 45    'Sheetpr + 20
                    End If
                Case "CAMBERTOP"
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72    '48 + 20 + cutpr
                    Else
                        ShapeCutPricing = 45    'sheetpr + 20
                    End If
                Case "SCROLLTOP"
                    ' Adding 999999 pushes the final price to at least the sentinel, so a scroll
                    ' top is treated as unpriced whatever rate is found.
                    ShapeCutPricing = 999999
                Case "ARCH"
                    If robover_Glass_Type >= 300 Then
                        ShapeCutPricing = 72    '48 + 20 ' cut already included in 48 value based on area
                    Else
                        ShapeCutPricing = 45    'SheetPr + 20  'cut is almost 0 for special calc Sheet prices
                    End If
            End Select 'TopShape
        End If 'ProductType = SGIP

        'Check Robover Shape for price OVERRIDE FOR EXCEPTIONS ???.  
        'Get Robover Code



        Dim roboverCode As String = CSSharedFunctions.Generate_Robover_ThermoCode(igpGlassH, igpglassW, glassName, GlassHeat, Annealed, PresetToFCPerson, 0.75)
        If isRboverGalssShape Then roboverCode = "SHAPE-" & roboverCode
        'Get Price section

        Dim RoboverSizeCorrection As Single = 0
        'ROBOVER OVERSIZE SURCHARGE
        If (igpGlassH <> 0) And (igpglassW <> 0) Then
            ' The long side is compared with the short side: a ratio over 10:1 adds 30%, over 5:1
            ' adds 15%, otherwise 0. Example: H=100, W=8 gives 10>8, so 0.3; H=100, W=15 fails
            ' 10>15 but passes 20>15, so 0.15. Equal sides go to the width branch and get no
            ' surcharge; a zero side skips the check.
            If igpGlassH > igpglassW Then
                If igpGlassH * 0.1 > igpglassW Then
                    '30% oversize
                    RoboverSizeCorrection = 0.3
                Else
                    If igpGlassH * 0.2 > igpglassW Then
                        '15% oversize
                        RoboverSizeCorrection = 0.15
                    End If
                End If

            Else
                If igpglassW * 0.1 > igpGlassH Then
                    '30% oversize
                    RoboverSizeCorrection = 0.3
                Else
                    If igpglassW * 0.2 > igpGlassH Then
                        '15% oversize
                        RoboverSizeCorrection = 0.15
                    End If
                End If
            End If
        End If

        'GET PRICE
        Dim aGlassRate As Double
        aGlassRate = 0
        Dim aSQInches As Single

        'This should be called to parse igp glass code and if code not found should look up addtional code sheet prRates
        If CInt(robover_Glass_Type) = CSSharedFunctions.Robover_Glass_Type.DoesnotHaveStandardIGPThickness Then
            ' Glass types flagged as lacking a standard IGP thickness skip both lookups and go
            ' straight to the sentinel.
            aGlassRate = 999999
        Else
            'Try To Get Standard Rate
            aGlassRate = GetRoboverreGlassPricingRate_Standard(roboverCode, GlassThickness)

            ' A standard rate is kept only when it is below 100000; the sentinel or any larger sum
            ' falls back to the lookup by glass type and thickness column.
            If Not (aGlassRate = 999999) And (aGlassRate < 100000) Then
                'Ok We Got a Price
            Else
                'Need To search for AdditionalPrices
                aGlassRate = GetRoboverreGlassPricingRate_NonStandard(robover_Glass_Type, GlassThickness)
            End If

        End If

        ' A sentinel rate is passed on rather than multiplied by the area.
        If aGlassRate >= 999999 Then
            RoboverGlassPrice = 999999
        Else
            'Calculate SQM Price but Use UPCHRAGE on price 
            aSQInches = CSSharedFunctions.GetRoboverSquareMeters(igpGlassH, igpglassW, 0)           'This is actually SQmeters
            'Cut Bottom to a specific sqmeter
            If aSQInches < 0.28 Then aSQInches = 0.28
            ' The area comes back in square metres and is floored at 0.28, so small panes bill as
            ' 0.28 m²: 0.2 m² at rate 150 becomes 0.28*150=42.
            RoboverGlassPrice = Math.Round(aSQInches * aGlassRate, 2)
        End If
        'Add shape upcharge
        RoboverGlassPrice = RoboverGlassPrice + ShapeCutPricing

        'Add RoboverSize Correction
        RoboverGlassPrice = RoboverGlassPrice + Math.Round(RoboverGlassPrice * RoboverSizeCorrection, 2)

        'RETURN Price 
        Return RoboverGlassPrice
    End Function


#End Region

#Region "IGP GLASS ATTRIBUTES"

    ''' <summary>
    ''' Thickness 3, 4, 5 or 6 picks which column of the attributes row holds the rate; any other
    ''' thickness skips the query and returns 999999. Rows matching either the type code or the
    ''' surcharge code are summed, so a type rate of 40 and a surcharge row of 5 give 45.
    ''' </summary>
    Private Function GetIGPGlassPricingRate(ByVal aType As CSSharedFunctions.IGP_Glass_Type, ByVal aSurcharge As CSSharedFunctions.IGP_Glass_Surcharge, ByVal Thickness As Integer) As Double
        Dim sqlquery As String
        Dim iprice As Double = 0
        Dim iTableHeader As String

        'get table header
        iTableHeader = ""
        Select Case Thickness
            Case 3
                iTableHeader = "attr2"
            Case 4
                iTableHeader = "attr3"
            Case 5
                iTableHeader = "attrvalue"
            Case 6
                iTableHeader = "flddesc"
            Case Else
                iTableHeader = ""
        End Select

        If Not iTableHeader = "" Then

            'Added DEFAULT GROUP TO SECOND SEARCH this is old price to be used in addition to actual price ' Having 999999 and actual price gives two results. 
            'WSO 544  IGP GLASS PRICES EXCEPTION [544	10/8/2014]
            sqlquery = "select " & iTableHeader & " from attributes where groupid = 544 and attr1 in ('" & aType & "','" & aSurcharge & "')"
            Dim Rate As Double
            Dim aRow As DataRow
            Rate = 0.0
            Try


                Dim aTable As DataTable = Nothing
                ' aTable is tested for Nothing afterwards, so a call that yields no table leaves
                ' the rate at 0.
                Call FillAttributeDataset(sqlquery, aTable)
                If Not aTable Is Nothing Then

                    For Each aRow In aTable.Rows

                        ' Commas become dots so decimal-comma values parse; Val stops at the first
                        ' non-numeric character and returns 0 for empty or text values, so such
                        ' rows add nothing.
                        Rate = Rate + Val(aRow(0).ToString.Replace(",", "."))
                    Next

                End If


            Catch ex As Exception

            End Try


            ' A zero sum, from no rows, unparsable values or an exception swallowed above, falls
            ' through to the 999999 sentinel.
            If Not Rate = 0 Then
                iprice = Rate
            End If


        End If

        If iprice = 0 Then iprice = 999999
        Return iprice
    End Function

#End Region

#Region "ROBOVER GLASS ATTRIBUTES"

    ''' <summary>
    ''' Looks up the full Robover code in the attributes table, with a null code treated as empty
    ''' and apostrophes doubled. The attrvalue of every matching row is summed, and a zero total
    ''' becomes 999999.
    ''' </summary>
    Private Function GetRoboverreGlassPricingRate_Standard(ByVal RoboVerreCode As String, ByVal Thickness As Integer) As Double
        Dim sqlquery As String
        Dim iprice As Double = 0

        sqlquery = "select attrvalue from attributes where groupid = 565 and attr1 in ('" & If(RoboVerreCode, "").Replace("'", "''") & "')"
        Dim Rate As Double
        Dim aRow As DataRow
        Rate = 0.0
        Try
            Dim aTable As DataTable = Nothing
            Call FillAttributeDataset(sqlquery, aTable)
            If Not aTable Is Nothing Then

                For Each aRow In aTable.Rows

                    Rate = Rate + Val(aRow(0).ToString.Replace(",", "."))
                Next

            End If


        Catch ex As Exception

        End Try


        If Not Rate = 0 Then
            iprice = Rate
        End If

        If iprice = 0 Then iprice = 999999
        Return iprice
    End Function

    ''' <summary>
    ''' Fallback rate keyed by the glass type's numeric value, in the same attribute group as the
    ''' standard codes, using the same thickness-to-column mapping as the IGP lookup; unsupported
    ''' thickness or a zero sum returns 999999.
    ''' </summary>
    Private Function GetRoboverreGlassPricingRate_NonStandard(ByVal aType As CSSharedFunctions.Robover_Glass_Type, ByVal Thickness As Integer) As Double
        Dim sqlquery As String
        Dim iprice As Double = 0
        Dim iTableHeader As String

        'get table header
        iTableHeader = ""
        Select Case Thickness
            Case 3
                iTableHeader = "attr2"
            Case 4
                iTableHeader = "attr3"
            Case 5
                iTableHeader = "attrvalue"
            Case 6
                iTableHeader = "flddesc"
            Case Else
                iTableHeader = ""
        End Select

        If Not iTableHeader = "" Then

            sqlquery = "select " & iTableHeader & " from attributes where groupid = 565 and attr1 in ('" & aType & "')"
            Dim Rate As Double
            Dim aRow As DataRow
            Rate = 0.0
            Try


                Dim aTable As DataTable = Nothing
                Call FillAttributeDataset(sqlquery, aTable)
                If Not aTable Is Nothing Then

                    For Each aRow In aTable.Rows

                        Rate = Rate + Val(aRow(0).ToString.Replace(",", "."))
                    Next

                End If


            Catch ex As Exception

            End Try


            If Not Rate = 0 Then
                iprice = Rate
            End If


        End If

        If iprice = 0 Then iprice = 999999
        Return iprice
    End Function

#End Region

#Region "SHELF COVER PRICING ATRIBUTES"

    ''' <summary>
    ''' Rows for the given strength and type are scanned in flddesc order. The first row whose
    ''' thickness is at least the current one, whose max-length column covers maxLength and whose
    ''' area column covers glassArea sets the new thickness. Example: current 4, rows 3 and then 5
    ''' (length 2000, area 3), with maxLength 1500 and area 2, gives 5. With no match or an error,
    ''' the thickness is unchanged; only glassThickness is written back.
    ''' </summary>
    Private Sub GetCoverPricingGetGlassThickness(ByVal glassArea As Single, ByRef glassThickness As Single, ByRef glassStrength As String, ByRef GlassType As String, ByRef maxLength As Single)
        Dim sqlquery As String
        sqlquery = "select flddesc, attr3 , attrvalue " & _
               " from attributes" & _
               " where groupID = 398 and" & _
               "  attr1 = '" & glassStrength.Replace("'", "''") & "' and" & _
               "  attr2 = '" & GlassType.Replace("'", "''") & "' order by flddesc ASC"
        Dim value As Single
        value = glassThickness
        Try

            Dim aTable As DataTable = Nothing
            Call FillAttributeDataset(sqlquery, aTable)
            If Not aTable Is Nothing Then
                For Each aRow As DataRow In aTable.Rows
                    If Val(aRow(0).ToString.Replace(",", ".")) >= glassThickness AndAlso _
                      Val(aRow(1).ToString.Replace(",", ".")) >= maxLength AndAlso _
                      Val(aRow(2).ToString.Replace(",", ".")) >= glassArea Then
                        value = (Val(aRow(0).ToString.Replace(",", ".")))
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        glassThickness = value
    End Sub


    ''' <summary>
    ''' Raises the thickness to the first listed tempering thickness for this glass type that is not
    ''' below it, and leaves it unchanged when none qualifies. There is no Try here, so a failing
    ''' query reaches the caller.
    ''' </summary>
    Private Sub getCoverPricingGetTempering(ByRef GlassThickness As Integer, ByVal glassType As String)
        Dim sqlquery As String
        Dim value As Integer

        sqlquery = "select attr2" & _
                " from attributes" & _
                " where groupID = 399 and" & _
                "  attr1 = '" & glassType.Replace("'", "''") & "' order by attr2 ASC"
        value = GlassThickness
        Dim aTable As DataTable = Nothing
        Call FillAttributeDataset(sqlquery, aTable)
        If Not aTable Is Nothing Then
            For Each aRow As DataRow In aTable.Rows
                If Val(aRow(0).ToString.Replace(",", ".")) >= GlassThickness Then
                    value = Val(aRow(0).ToString)
                    Exit For
                End If
            Next
        End If
        GlassThickness = value
    End Sub

    ''' <summary>
    ''' Takes flddesc from the first row whose length and area columns cover maxlength and
    ''' glassArea. Both the starting value and the found value pass through an Integer local, so
    ''' specialValue always comes back as a whole number.
    ''' </summary>
    Private Sub GetCoverPricingGetSpecialPricing(ByRef specialValue As Single, ByVal lookupstring As String, ByVal maxlength As Single, ByVal glassArea As Single)
        Dim sqlquery As String
        Dim value As Integer


        sqlquery = "select flddesc, attr3, attrvalue" & _
                " from attributes" & _
                " where groupID = 400 and" & _
                "  attr1 = '" & lookupstring.Replace("'", "''") & "' order by attr1 ASC"
        value = specialValue

        Dim atable As DataTable = Nothing
        Call FillAttributeDataset(sqlquery, atable)

        If Not atable Is Nothing Then

            For Each aRow As DataRow In atable.Rows
                If (Val(aRow(1).ToString.Replace(",", ".")) >= maxlength) AndAlso _
                    (Val(aRow(2).ToString.Replace(",", ".")) >= glassArea) Then
                    value = (Val(aRow(0).ToString.Replace(",", ".")))
                    Exit For
                End If
            Next

        End If
        specialValue = value

    End Sub
    ''' <summary>
    ''' The thickness is converted to Integer for the key, so 5.6 looks up "6". A returned row
    ''' overwrites GlassPricing; no row or an error leaves the caller's price as passed in.
    ''' </summary>
    Private Sub GetCoverPricingGetTemperingPricing(ByRef GlassPricing As Single, ByVal glassThickness As Single)
        Dim sqlquery As String
        Dim value As Single


        sqlquery = "select top 1 attrvalue" & _
        " from attributes" & _
        " where groupID = 401 and" & _
        "  attr1 = '" & CInt(glassThickness).ToString.Replace("'", "''") & "' order by attr1 ASC"
        value = GlassPricing
        Try

            Dim aTable As DataTable = Nothing
            Call FillAttributeDataset(sqlquery, aTable)
            If Not aTable Is Nothing Then
                For Each aRow As DataRow In aTable.Rows
                    value = Val(aRow(0).ToString.Replace(",", "."))
                    GlassPricing = value
                Next
            End If

        Catch ex As Exception

        End Try


    End Sub


#End Region

#Region "PRICING MOD"


    ''' <summary>
    ''' Returns True when any non-null mod named pmod, compared after removing spaces from the mod's
    ''' name, has a value of 999998 or more. Only containers with an empty prefix or a prefix
    ''' containing wid are searched. pmod itself is not stripped, so it must be passed without
    ''' spaces to match.
    ''' </summary>
    Private Function LookForPriceModValue(ByVal PriceMods As NonCS_Pricing.PriceModContainerList, ByVal pmod As String, ByVal wid As String) As Boolean
        Dim value As Boolean = False
        Dim priceModContainer_ As NonCS_Pricing.PriceModContainer
        For Each priceModContainer_ In PriceMods
            If Not priceModContainer_ Is Nothing Then
                If priceModContainer_.ModNamePrefix = "" Or priceModContainer_.ModNamePrefix.Contains(wid) Then
                    Dim ScriptPriceMod_ As NonCS_Pricing.ScriptPriceMod
                    For Each ScriptPriceMod_ In priceModContainer_.lPriceMods
                        If Not ScriptPriceMod_ Is Nothing Then
                            If ScriptPriceMod_.Name.Replace(" ", "") = pmod Then
                                If ScriptPriceMod_.Value >= 999998 Then
                                    value = True
                                End If
                            End If
                        End If
                    Next
                End If
            End If


        Next priceModContainer_

        Return value
    End Function
#End Region

#Region "COMMON LIBRARY ACCESS CHECK"

    ''' <summary>
    ''' True when a user object exists and is not a manufacturer, or, failing that, when the data
    ''' access connection type is Manufacturer_1; with neither object present it returns False.
    ''' </summary>
    Private Function IsAccessingFromOutside(ByVal oCommon As WeltaRia.VSACommon) As Boolean
        Dim value As Boolean = False

        If UserObject Is Nothing = False Then
            If UserObject.Manufacturer = False Then
                value = True
            End If
        End If
        If value = False Then
            If DataAccess Is Nothing = False AndAlso DataAccess.DataAccessSQLConnectionType = SQLConnectionType.Manufacturer_1 Then
                value = True
            End If
        End If
        Return value
    End Function

#End Region

#Region "USER SECURITY XML"

    ''' <summary>
    ''' True when the security XML contains the exact, case-sensitive text DISABLEDISCOUNT anywhere;
    ''' a missing user or missing XML gives False.
    ''' </summary>
    Private Function isCurrentUserSetToListPricingOnly(ByVal oCommon As WeltaRia.VSACommon) As Boolean
        'get user's security package.
        'Disable Discount if setup in Xml

        Dim value As Boolean = False
        If UserObject Is Nothing = False Then
            If UserObject.SecurityXML Is Nothing = False Then

                If UserObject.SecurityXML.Contains("DISABLEDISCOUNT") Then value = True
                ' use this to change a price score of 999998 to 999999
            End If
        End If
        Return value
    End Function

#End Region

#Region "IS SLAB STOCK"

    ''' <summary>
    ''' Reads the slab style from the sidelite or door panel questions, depending on product type.
    ''' Fiberglass slabs switch both attribute groups and add a texture filter. The style may then
    ''' be remapped through the recycled-only group, and the result is keyed with call width and
    ''' height. It returns True only when a matching row has flddesc "S"; any exception returns
    ''' False.
    ''' </summary>
    Private Function IsSlabStock(ByVal ow As WeltaRia.Window) As Boolean
        Dim value As Boolean = False
        Dim sqlquery As String = ""
        Dim Style As String = ""
        Dim Texture As String = ""

        'set constants
        Dim attrGroupId As String = "328"
        Dim attrGroupId_RecycledSlabOnly As String = "330"

        Try
            If ow Is Nothing = False Then
                If ow.ProductType = WeltaRia.ProductTypes.SideLite Then
                    Dim aScreen As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
                    If Not aScreen Is Nothing Then
                        If IsFiberglassSlab(ow) Then
                            If Not aScreen.Questions(qSIDELITEFIBERGLASSSLAB) Is Nothing Then
                                'set constants for fiberglass slab
                                attrGroupId = "445"
                                attrGroupId_RecycledSlabOnly = "444"
                                'get style
                                Style = aScreen.Questions(qSIDELITEFIBERGLASSSLAB).CurrentAnswerBackendName
                            End If

                            'get texture
                            If Not aScreen.Questions(qSIDELITEFIBERGLASSSLABTEXTURE) Is Nothing Then
                                ' The texture answer is uppercased and its "WOODGRAIN " prefix
                                ' removed before it is added as an extra condition on attrvalue;
                                ' steel slabs get no texture condition.
                                Texture = " and attrvalue = '" & aScreen.Questions(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswerBackendName.ToUpper.Replace("WOODGRAIN ", "").Replace("'", "''") & "'"
                            End If
                        Else
                            If Not aScreen.Questions(qSIDELITESTEELSLAB) Is Nothing Then
                                'get style
                                Style = aScreen.Questions(qSIDELITESTEELSLAB).CurrentAnswerBackendName
                            End If
                        End If
                    End If
                Else
                    'it is door
                    Dim aScreen As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
                    If Not aScreen Is Nothing Then
                        If IsFiberglassSlab(ow) Then
                            If Not aScreen.Questions(qDOORPANELFIBERGLASSSLAB) Is Nothing Then
                                'set constants for fiberglass slab
                                attrGroupId = "445"
                                attrGroupId_RecycledSlabOnly = "444"
                                'get style
                                Style = aScreen.Questions(qDOORPANELFIBERGLASSSLAB).CurrentAnswerBackendName
                            End If

                            'get texture
                            If Not aScreen.Questions(qDOORPANELFIBERGLASSSLABTEXTURE) Is Nothing Then
                                Texture = " and attrvalue = '" & aScreen.Questions(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswerBackendName.ToUpper.Replace("WOODGRAIN ", "").Replace("'", "''") & "'"
                            End If
                        Else
                            If Not aScreen.Questions(qDOORPANELSTEELSLAB) Is Nothing Then
                                'get style
                                Style = aScreen.Questions(qDOORPANELSTEELSLAB).CurrentAnswerBackendName
                            End If
                        End If
                    End If
                End If

            End If

            'only if it is available only for recycled slab
            sqlquery = "select attrvalue from attributes where groupID = " & attrGroupId_RecycledSlabOnly & " and " & _
                         " attr1 = '" & Style.ToString.Replace("'", "''") & "'"
            Dim rTable As DataTable = Nothing
            ' When the style has rows in the recycled-only group, their attrvalue replaces the
            ' style, and with several rows the last one wins; no row keeps the original style.
            Call FillAttributeDataset(sqlquery, rTable)
            If Not rTable Is Nothing Then
                For Each aRow As DataRow In rTable.Rows
                    Style = aRow(0).ToString()
                Next

            End If

            Dim h As String = ""
            Dim w As String = ""
            Dim aDim As Dimension
            Dim hDim As Dimension

            aDim = ow.Dimensions("Call Width")
            hDim = ow.Dimensions("Call Height")
            ' Custom heights are matched by searching the backend name for 79, 84, 95 and then 75,
            ' in that order, with 75 mapped to "75 7/8"; a custom name with none of these leaves h
            ' empty. Standard heights take the first two characters of the display name, so "80
            ' in" gives "80". A display name shorter than two characters throws, and the Catch
            ' turns that into False.
            If hDim.CurrentAnswerBackendName.ToUpper.Contains("CUSTOM") Then
                If hDim.CurrentAnswerBackendName.ToUpper.Contains("79") Then
                    h = "79"
                ElseIf hDim.CurrentAnswerBackendName.ToUpper.Contains("84") Then
                    h = "84"
                ElseIf hDim.CurrentAnswerBackendName.ToUpper.Contains("95") Then
                    h = "95"
                ElseIf hDim.CurrentAnswerBackendName.ToUpper.Contains("75") Then
                    h = "75 7/8"
                End If
            Else
                h = hDim.CurrentAnswer.DisplayName.Substring(0, 2)
                h = h.Replace("75", "75 7/8")
            End If
            w = aDim.CurrentAnswer.DisplayName.Substring(0, 2)

            sqlquery = "select flddesc from attributes where groupID = " & attrGroupId & " and " & _
                        " attr1 = '" & Style.ToString.Replace("'", "''") & "' and attr2='" & w.Replace("'", "''") & "' and attr3='" & h.Replace("'", "''") & "'" & Texture
            ' rTable is reused from the remap query and refilled here; any returned row with
            ' flddesc exactly "S" marks the slab as stock.
            FillAttributeDataset(sqlquery, rTable)
            If Not rTable Is Nothing Then
                For Each aRow As DataRow In rTable.Rows
                    If aRow(0).ToString = "S" Then
                        value = True
                    End If
                Next

            End If

        Catch ex As Exception
        End Try

        Return value
    End Function


#End Region

#Region "STEELSIDE SLAB DOOR UPCHARGE"

    ''' <summary>
    ''' Returns the attrvalue of the last row matching the steel slab style, width and height, or 0
    ''' when nothing matches. Width and height come from the call dimensions and are parsed as in
    ''' IsSlabStock. That parsing runs before the Try, so an exception there reaches the caller,
    ''' while lookup errors return 0.
    ''' </summary>
    Private Function GetSteelSlabStyleUpcharge(ByVal ow As WeltaRia.Window) As Single
        Dim value As Single = 0
        Dim sqlquery As String
        Dim Style As String = ""

        'set constants
        Dim attrGroupId As String = "592"

        Dim h As String = ""
        Dim w As String = ""
        Dim aDim As Dimension
        Dim hDim As Dimension

        aDim = ow.Dimensions("Call Width")
        hDim = ow.Dimensions("Call Height")
        If hDim.CurrentAnswerBackendName.ToUpper.Contains("CUSTOM") Then
            If hDim.CurrentAnswerBackendName.ToUpper.Contains("79") Then
                h = "79"
            ElseIf hDim.CurrentAnswerBackendName.ToUpper.Contains("84") Then
                h = "84"
            ElseIf hDim.CurrentAnswerBackendName.ToUpper.Contains("95") Then
                h = "95"
            ElseIf hDim.CurrentAnswerBackendName.ToUpper.Contains("75") Then
                h = "75 7/8"
            End If
        Else
            h = hDim.CurrentAnswer.DisplayName.Substring(0, 2)
            h = h.Replace("75", "75 7/8")
        End If
        w = aDim.CurrentAnswer.DisplayName.Substring(0, 2)


        Try
            If ow Is Nothing = False Then
                If ow.ProductType = WeltaRia.ProductTypes.SideLite Then
                    Dim aScreen As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
                    Style = aScreen.Questions(qSIDELITESTEELSLAB).CurrentAnswerBackendName
                Else
                    Dim aScreen As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
                    Style = aScreen.Questions(qDOORPANELSTEELSLAB).CurrentAnswerBackendName
                End If

            End If

            ' The query runs only when style, width and height are all non-empty; a custom height
            ' with none of the known numbers leaves h empty, and the upcharge stays 0.
            If Not h = "" And Not w = "" And Not Style = "" Then
                sqlquery = "Select attrvalue from attributes where groupID = " & attrGroupId & " and " & _
                    " attr1 = '" & Style.ToString.Replace("'", "''") & "' and attr2='" & w.Replace("'", "''") & "' and attr3='" & h.Replace("'", "''") & "'"
                Dim rTable As DataTable = Nothing

                Call FillAttributeDataset(sqlquery, rTable)
                If Not rTable Is Nothing Then
                    For Each aRow As DataRow In rTable.Rows
                        ' Val reads the item directly, so a value with a decimal comma stops at
                        ' the comma, and with several rows the last one wins.
                        value = Val(aRow.Item(0))
                    Next
                End If
            End If

        Catch ex As Exception

        End Try

        Return value
    End Function

#End Region

End Class
