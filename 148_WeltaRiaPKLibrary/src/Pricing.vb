' Supplies the custom pricing values and derived dimension variables that the pricing engine asks
' this class for by name. CustomValue is the main entry point. It routes a function name by
' substring to a dimensional lookup across customer groups, to a lookup on the combined width of
' all windows, or to glass pricing. Any other name is matched exactly against a list of helpers,
' and names it does not handle go back to the base class. CalculateOtherPricingVariable answers
' requests for variables such as frame and glass dimensions. The methods share m_iPriceBookID and
' m_Common, and they use PropertyBag, a Hashtable that caches query results keyed by their SQL
' text.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.PKLibraryConstants
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowLibrary
Imports ZALDETIA.CommonConstantsLibrary
Imports ZALDETIA.PriceProLibrary
Imports WeltaRia.PKLibrary.CSSharedFunctions
Imports WeltaRia.Data
Imports WeltaRia.PKLibraryRuleBaseConstants
Imports ZALDETIA.ClassLibrary

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

#Region " Question Text constants"
    ''' <summary>
    ''' Questions and question groups are found by these display texts, so a constant must stay
    ''' identical to the question text the model uses, including spacing such as the double space in
    ''' qUNITINTERNALOPTIONS.
    ''' </summary>
    Private Const qgUNITTYPE As String = "Unit Type"
    Private Const qUNITTYPE_UNITTYPE As String = "Unit Type"
    Private Const qUNITTYPE_COMMODITYDOOR As String = "Commodity Door"
    Private Const qUNITTYPE_PRODUCTBRANDING As String = "Product Branding"
    Private Const qUNITTYPE_GROUPUPC As String = "Group UPC"
    Private Const qFRAME__JAMB_THICKNESS As String = "Frame Thickness"
    Private Const qgSIDELITEPANEL As String = "Sidelite Panel"
    Private Const qgDOORPANEL As String = "Door Panel"
    Private Const qUNITINTERNALOPTIONS As String = "Show Additional Options  (Internal Only)"
    Private Const qgGLASS As String = "Glass"
    Private Const qgFRAME As String = "Frame"
    Private Const qgDISCOUNTING As String = "Discounting"
    Private Const qUNITTYPE__MULLING_CONSTRUCTION_METHOD As String = "Mulling Construction Method"
    Private Const qFRAMEJAMBDEPTH As String = "Jamb Width"
    Private Const qFRAME_SILLTYPE As String = "Sill Type"
    Private Const qFRAME_SILLDEPTH As String = "Sill Depth"
    Private Const qSIDELITEGLASSFAMILY As String = "Sidelite Glass Family"
    Private Const qSIDELITEGLASSSIZE As String = "Sidelite Glass Size"
    Private Const qSIDELITEGLASSCAMING As String = "Sidelite Caming Options"
    Private Const qSIDELITEGLASSNOVATECH As String = "Sidelite Novatech Glass Name"
    Private Const qSIDELITEGLASSTRIMLITE As String = "Sidelite Trimlite Glass Name"
    Private Const qSIDELITEGLASSSPECIALTY As String = "Sidelite Specialty Glass Name"
    Private Const qSIDELITEGLASSVERRESELECT As String = "Sidelite Verre Select Glass Name"
    Private Const qSIDELITEGLASSVITREART As String = "Sidelite Vitre-Art Glass Name"
    Private Const qSIDELITEGLASSODL As String = "Sidelite ODL Glass Name"
    Private Const qDOORPANELGLASSFAMILY As String = "Door Glass Family"
    Private Const qDOORPANELGLASSSIZE As String = "Glass Size"
    Private Const qDOORPANELGLASSCAMING As String = "Caming Options"
    Private Const qDOORPANELGLASSNOVATECH As String = "Novatech Glass Name"
    Private Const qDOORPANELGLASSTRIMLITE As String = "Trimlite Glass Name"
    Private Const qDOORPANELGLASSSPECIALTY As String = "Specialty Glass Name"
    Private Const qDOORPANELGLASSVERRESELECT As String = "Verre Select Glass Name"
    Private Const qDOORPANELGLASSVITREART As String = "Vitre-Art Glass Name"
    Private Const qDOORPANELGLASSODL As String = "ODL Glass Name"
    Private Const qSLABMATERIAL As String = "Slab Material"
    Private Const qDOORPANELSTEELSLAB As String = "Steel Slab Style"
    Private Const qDOORPANELFIBERGLASSSLAB As String = "Fiberglass Slab Style"
    Private Const qDOORPANELFIBERGLASSSLABTEXTURE As String = "Fiberglass Slab Texture"
    Private Const qSIDELITESTEELSLAB As String = "Steel Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLAB As String = "Fiberglass Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLABTEXTURE As String = "Fiberglass Sidelite Texture"
    Private Const qGLASS_GLASSTYPE As String = "Glass Type"
    Private Const qGLASS_EXTERIORPANELGLASSTYPE As String = "Exterior Panel Glass Type"
    Private Const qGLASS_INTERIORPANELGLASSTYPE As String = "Interior Panel Glass Type"
    Private Const qgParts As String = "Parts"
    Private Const qgCOLORFINISH As String = "Color / Finish"
    Private Const qCOLORFINISH_EXTERIORPAINTCOLOR As String = "Exterior Paint Color"
    Private Const qCOLORFINISH_INTERIORPAINTCOLOR As String = "Interior Paint Color"
    Private Const qCOLORFINISH_EXTERIORCOLOR As String = "Exterior Color"
    Private Const qCOLORFINISH_INTERIORCOLOR As String = "Interior Color"
    ''' <summary>
    ''' Discount answers come in pairs of a percentage (%) and an amount ($), each read under the
    ''' qgDISCOUNTING group by these labels.
    ''' </summary>
    Private Const qDISCOUNTING_GENERAL_DISCOUNT As String = "General discount (%)"
    Private Const qDISCOUNTING_VOLUME_REBATE As String = "Volume Rebate (%)"
    Private Const qDISCOUNTING_PICKUP_DISCOUNT As String = "Pickup Discount (%)"
    Private Const qDISCOUNTING_RONA_ADD_DISCOUNT As String = "Rona Additional Discount (%)"
    Private Const qDISCOUNTING_FLYER_PRCT As String = "Flyer (%)"
    Private Const qDISCOUNTING_FLYER_AMOUNT As String = "Flyer ($)"
    Private Const qDISCOUNTING_PROMOTIONAL_DISCOUNT_PRCT As String = "Promotional Discount (%)"
    Private Const qDISCOUNTING_PROMOTIONAL_DISCOUNT_AMOUNT As String = "Promotional Discount ($)"
    Private Const qDISCOUNTING_BOOKING_PRCT As String = "Booking (%)"
    Private Const qDISCOUNTING_BOOKING_AMOUNT As String = "Booking ($)"
    Private Const qDISCOUNTING_LOWE_PRCT As String = "LowE (%)"
    Private Const qDISCOUNTING_LOWE_AMOUNT As String = "LowE ($)"
    Private Const qDISCOUNTING_PROJECTS_PRCT As String = "Projects (%)"
    Private Const qDISCOUNTING_PROJECTS_AMOUNT As String = "Projects ($)"
    Private Const qDISCOUNTING_SHOWROOM_PRCT As String = "Showroom (%)"
    Private Const qDISCOUNTING_SHOWROOM_AMOUNT As String = "Showroom ($)"
    Private Const qDISCOUNTING_OTHER_DISCOUNT_NAME As String = "Other discount Name"
    Private Const qDISCOUNTING_OTHER_PRCT As String = "Other (%)"
    Private Const qDISCOUNTING_OTHER_AMOUNT As String = "Other ($)"
#End Region
#Region "Customer dimensional pricing method based on price book used"

    ''' <summary>
    ''' Returns the lowest best-fit dimensional price for the window across the base table and one
    ''' table per customer group. For example, with table "CustomerPricingDimensionDoors" and groups
    ''' "A" and "B", the base table is "Doors", and "DoorsA" and "DoorsB" are looked up with the
    ''' same width, height and price book. If they give 500, 450 and 999999, the result is 450.
    ''' </summary>
    Public Function CustomerDimensionalPricing(ByVal window As Window, ByVal strTableName As String) As Double
        Dim groups As String()
        Dim strValue As String
        Dim dblValue1 As Double = 0
        Dim dblValue2 As Double = 0

        ' Remove(0, n) drops the first 24 characters, which are the prefix when the name starts
        ' with it. This leaves only the table name that the lookups use.
        If strTableName.Contains("CustomerPricingDimension") Then
            strTableName = strTableName.Remove(0, "CustomerPricingDimension".Length)
        End If

        'get the customer groups of this window's customer
        GetCustomerGroups(groups)

        'get first value using initial table name
        dblValue1 = DataAccess.LookupPricingDimBestFit("0", strTableName, window.Width, window.Height, New PricingReturnCodes(), m_iPriceBookID)

        'for additional customer groups, look them up and compare with the initial value - get the minimum
        For Each strValue In groups
            'get second value using the table name with the group appended
            dblValue2 = DataAccess.LookupPricingDimBestFit("0", strTableName & strValue, window.Width, window.Height, New PricingReturnCodes(), m_iPriceBookID)
            'Values of 999998 and above mean no price was found
            If dblValue2 < dblValue1 And dblValue2 < 999998 Then
                dblValue1 = dblValue2
            End If
        Next

        ' When the base table has no price and no group table does either, the base sentinel
        ' (999998 or more) is returned unchanged, so callers must treat such values as "no price".
        Return (dblValue1)
    End Function

    ''' <summary>
    ''' Fills oDT with the result of strSQL, first trying the PropertyBag cache keyed by the SQL
    ''' text. Only on a miss or a non-table entry does it run the query and store the outcome.
    ''' Repeated calls with identical SQL therefore hit the database once.
    ''' </summary>
    Private Sub FillAttributeDataset(ByVal strSQL As String, ByRef oDT As DataTable)

        Dim blnCreateNew As Boolean
        Dim OobjDataSet As Object
        blnCreateNew = True
        OobjDataSet = GetDataSet(strSQL)
        If Not IsNothing(OobjDataSet) Then
            Try
                ' If the cached object is not a DataTable, the cast throws and is swallowed.
                ' blnCreateNew then stays True, so the query runs and its result overwrites that
                ' cache entry.
                oDT = CType(OobjDataSet, DataTable)
                blnCreateNew = False
            Catch ex As Exception
            End Try
        End If
        ' On a cache hit, nothing below runs and oDT is the cached table itself.
        If blnCreateNew = True Then
            Dim ExecuteQuery As PKDataAccess = New PKDataAccess(Me)
            Dim dstValidationData As DataSet
            dstValidationData = ExecuteQuery.ExecuteQuery(strSQL)
            ' When the query returns nothing or no tables, oDT keeps whatever the caller passed
            ' in, and that value is what gets cached under strSQL.
            If dstValidationData IsNot Nothing Then
                If dstValidationData.Tables.Count > 0 Then
                    oDT = dstValidationData.Tables(0)
                End If
            End If
            ' Caching uses the exact SQL string as the key, so two queries that differ only in
            ' whitespace or case are cached separately.
            AddToPropertyBag(PropertyBag, strSQL, oDT)
        End If
    End Sub
#End Region

#Region "Property Bag for Script Library"


    ''' <summary>
    ''' Returns the PropertyBag entry stored under Model, or Nothing when the bag is missing or has
    ''' no such key.
    ''' </summary>
    Private Function GetDataSet(ByVal Model As String) As Object


        Dim objDataSet As Object

        Dim aParams(1) As Object
        Dim strMethodName As String = "FindProperty"
        aParams(0) = Me.PropertyBag
        aParams(1) = Model

        objDataSet = Me.FindProperty(Me.PropertyBag, Model)

        Return objDataSet
    End Function
    ''' <summary>
    ''' Inserts or overwrites a key. The Contains check is needed because Hashtable.Add throws on an
    ''' existing key, while the indexer assignment replaces the value.
    ''' </summary>
    Public Sub AddToPropertyBag(ByVal APropertyBag As Hashtable, ByVal Key As Object, ByVal Value As Object)
        If APropertyBag.Contains(Key) Then
            APropertyBag.Item(Key) = Value
        Else
            APropertyBag.Add(Key, Value)
        End If
    End Sub
    ''' <summary>
    ''' The Hashtable indexer yields Nothing for an absent key, so a missing bag and a missing key
    ''' give the same Nothing result.
    ''' </summary>
    Public Function FindProperty(ByVal APropertyBag As Hashtable, ByVal FindKey As Object) As Object
        Dim ReturnValue As Object = Nothing
        If Not IsNothing(APropertyBag) Then
            ReturnValue = APropertyBag.Item(FindKey)
        End If
        Return ReturnValue
    End Function
#End Region

    ' Custom Value Functions are user Defined Custom Value Functions that will return a single value for 1 unit
    Protected Overrides Function CustomValue(ByVal FunctionName As String, ByVal Params As NonCS_Pricing.CustomPricingValueParam) As Single
        Dim dblResult As Single
        ' The base value is computed first and kept as the result for every branch below that does
        ' not assign one, such as a named helper called with no window.
        dblResult = MyBase.CustomValue(FunctionName, Params)
        ' Params is cast to the function-parameter type to reach its window. unit is Nothing when
        ' the request carries no window, and most branches check for that.
        Dim unit As Window = CType(CType(Params, NonCS_Pricing.CustomPricingFunctionParam).Window, Window)
        ' The substring checks run in this order, so a name containing more than one marker is
        ' handled by the first branch that matches.
        If FunctionName.Contains("CustomerPricingDimension") = True Then
            If Not unit Is Nothing Then
                dblResult = CustomerDimensionalPricing(unit, FunctionName)
            Else
                ' With no window there are no dimensions to look up, so the same "no price"
                ' sentinel used by the dimensional lookups is returned.
                dblResult = 999999
            End If
        ElseIf FunctionName.Contains("RangeTableWrap") = True Then
            Dim strPrice As String, X As Single, Y As Single
            strPrice = FunctionName
            ' The longer marker must be removed first. Removing "RangeTableWrap" from
            ' "RangeTableWrapping" would leave a stray "ping" in the table name.
            If strPrice.Contains("RangeTableWrapping") Then
                strPrice = Replace(strPrice, "RangeTableWrapping", "")
            Else
                strPrice = Replace(strPrice, "RangeTableWrap", "")
            End If
            ' Underscores become spaces to form the table name. For example,
            ' "RangeTableWrap_Front_Trim" becomes " Front Trim".
            strPrice = Replace(strPrice, "_", " ")
            Dim tempWindow As Window
            ' This starts from the first window, so m_Common must hold at least one window. X is
            ' the leftmost start and Y is the total span width.
            X = m_Common.Windows(0).StartX
            Y = m_Common.Windows(0).Width
            'X = startx of left-most unit
            'Y = width up to the right side of the right-most unit
            For Each tempWindow In m_Common.Windows
                ' This widens the span to the left. With the first window at X=10, Y=30 and
                ' another window at StartX 0, Y becomes 30+10-0=40 and X becomes 0, which covers 0
                ' to 40.
                If tempWindow.StartX < X Then
                    Y = Y + X - tempWindow.StartX
                    X = tempWindow.StartX
                End If
                ' This widens the span to the right when a window's right edge passes X+Y. With
                ' X=0 and Y=40, a window at 30 with width 20 gives Y=50.
                If tempWindow.StartX + tempWindow.Width > X + Y Then
                    Y = tempWindow.StartX + tempWindow.Width - X
                End If
            Next
            ' The range table is looked up by the total span width only, with 0 as the second
            ' dimension.
            dblResult = DataAccess.LookupPricingDim(strPrice, "0", Y, 0, New PricingReturnCodes, m_iPriceBookID)
        ElseIf FunctionName.Contains("GetLitePrice") = True Then
            Dim wnWindow As Window = CType(CType(Params, NonCS_Pricing.CustomPricingFunctionParam).Window, Window)
            dblResult = RunGlassPricing(wnWindow)
        Else
            Select Case FunctionName
                ' From here on, names must match exactly. Unmatched names fall through to Case
                ' Else.
                Case "NoofUniqueColorMatch"
                    dblResult = GetNumberOfCustomColor("Color match")

                Case "NoofUniqueReproductionColors"
                    dblResult = GetNumberOfCustomColor("Reproduction of Color Match")

                Case "NoofUniquePaintColors"
                    dblResult = GetNumberofUniquePaintColors()

                Case "SideliteGlassInsertPrice"
                    ' Without a window, the result stays the base value set at the top.
                    If Not unit Is Nothing Then
                        dblResult = GetSideliteGlassInsertPrice(unit)
                    End If

                Case "GetCoverPricing"
                    If Not unit Is Nothing Then
                        dblResult = GetCoverPricing(unit)
                    End If

                Case "GetAluminumGlassMouldingPrice"
                    If Not unit Is Nothing Then
                        dblResult = GetAluminumGlassMouldingPrice(unit)
                    End If
                Case "GetSteelSlabStyleUpcharge"
                    If Not unit Is Nothing Then
                        dblResult = GetSteelSlabStyleUpcharge(unit)
                    End If
                Case "GetAluminumGlassMouldingPrice_H2015"
                    If Not unit Is Nothing Then
                        dblResult = GetAluminumGlassMouldingPrice_H2015(unit)
                    End If

                Case "GetPVCGlassMouldingPrice"
                    If Not unit Is Nothing Then
                        dblResult = GetPVCGlassMouldingPrice(unit)
                    End If

                Case "GetPVCGlassMouldingPrice_PromoPLus2015"
                    If Not unit Is Nothing Then
                        dblResult = GetPVCGlassMouldingPrice_PromoPLus2015(unit)
                    End If

                Case "GetPVCGlassMouldingUpcharge_Contemporain"
                    If Not unit Is Nothing Then
                        dblResult = GetPVCGlassMouldingUpcharge_Contemporain(unit)
                    End If

                Case "GetSliderOverallJambDepth"
                    If Not unit Is Nothing Then
                        dblResult = GetSliderOverallJambDepth(unit)
                    End If

                Case "GetPaintMultiplier"
                    ' 1 is the neutral multiplier. A window with no ParentCommon stays at 1, and
                    ' m_Common is used only when there is no window at all.
                    Dim sngReturnValue As Single = 1
                    If Not unit Is Nothing Then
                        If Not unit.ParentCommon Is Nothing Then
                            sngReturnValue = GetPaintMultiplier("Paint Discount", unit.ParentCommon)
                        End If
                    Else
                        If Not m_Common Is Nothing Then
                            sngReturnValue = GetPaintMultiplier("Paint Discount", m_Common)
                        End If
                    End If
                    dblResult = sngReturnValue

                Case "GetDecliteMultiplier"
                    Dim sngReturnValue As Single = 1
                    If Not unit Is Nothing Then
                        ' The declite multiplier always uses m_Common, even when the window has
                        ' its own ParentCommon.
                        sngReturnValue = GetDecliteMultiplier(unit, m_Common)
                    End If
                    dblResult = sngReturnValue

                Case "GetBasePriceMultiplier"
                    Dim sngReturnValue As Single = 1
                    If Not unit Is Nothing Then
                        'Uses the overloaded function in the CSSharedFunctions, with the unit's own parent common when there is one
                        If Not unit.ParentCommon Is Nothing Then
                            ' Unlike the paint multiplier, a window without a ParentCommon falls
                            ' back to m_Common here.
                            sngReturnValue = GetBasePriceMultiplier(unit, unit.ParentCommon)
                        Else
                            sngReturnValue = GetBasePriceMultiplier(unit, m_Common)
                        End If
                    End If
                    dblResult = sngReturnValue

                Case "GetDecliteDiscount"

                    Dim sngReturnValue As Single = 0
                    ' Any failure in the discount helper, including one caused by a missing
                    ' window, is turned into a zero discount.
                    Try
                        sngReturnValue = GetDecliteDiscount(unit)
                    Catch ex As Exception
                        sngReturnValue = 0
                    End Try

                    dblResult = sngReturnValue

                Case "GetSlabBasePriceMultiplier"
                    Dim sngReturnValue As Single = 1
                    If Not unit Is Nothing Then
                        ' ProductType 1 is treated as a door elsewhere in this class. Such units
                        ' skip the slab multiplier and keep the neutral 1.
                        If Not unit.ProductType = 1 Then
                            If Not unit.ParentCommon Is Nothing Then
                                'Uses the overloaded functions in the CSSharedFunctions
                                sngReturnValue = GetSlabBasePriceMultiplier(unit, unit.ParentCommon)
                            Else
                                sngReturnValue = GetSlabBasePriceMultiplier(unit, m_Common)
                            End If
                        End If
                    End If
                    dblResult = sngReturnValue

                Case "GetSlabBasePriceDiscount"
                    Dim sngReturnValue As Single = 0
                    If Not unit Is Nothing Then
                        ' The same door exclusion applies as for the slab multiplier, but with 0
                        ' as the neutral discount value.
                        If Not unit.ProductType = 1 Then
                            If Not unit.ParentCommon Is Nothing Then
                                'Uses the overloaded functions in the CSSharedFunctions
                                sngReturnValue = GetSlabBasePriceDiscount(unit, unit.ParentCommon)
                            Else
                                sngReturnValue = GetSlabBasePriceDiscount(unit, m_Common)
                            End If
                        End If
                    End If
                    dblResult = sngReturnValue

                Case "GetShapedTransomGrillePrice"
                    If Not unit Is Nothing Then
                        dblResult = GetShapedTransomGrillePrice(unit)
                    End If

                    ' Read the part number from the parts question, look-up the part and return its resale value
                Case "GetTrackpointPartResellValue"
                    If Not unit Is Nothing Then
                        'Get real value if users selected a part number and if the partnumber is displaying a value
                        Try
                            ' AndAlso stops at the first false test, so Visible and
                            ' CurrentStringValue are read only on questions shown to exist. A
                            ' missing Parts group throws inside the Try and is swallowed.
                            If Not unit.QuestionGroups(qgParts).Questions("Part Number") Is Nothing AndAlso _
                               unit.QuestionGroups(qgParts).Questions("Part Number").Visible = True AndAlso _
                               Not unit.QuestionGroups(qgParts).Questions("Search Results") Is Nothing AndAlso _
                               Not unit.QuestionGroups(qgParts).Questions("Search Results").CurrentAnswer Is Nothing AndAlso _
                               (unit.QuestionGroups(qgParts).Questions("Part Number").CurrentStringValue <> "") Then
                                '   Get the parts resell value
                                CustomValue = GetTrackpointPartResellValue(unit.QuestionGroups(qgParts).Questions("Part Number").CurrentStringValue)
                                ' The function returns right after setting CustomValue, without
                                ' passing through dblResult. When any test fails, the base value
                                ' is returned instead.
                                Exit Function
                            End If
                        Catch ex As Exception
                            'Should always return something.
                        End Try

                    End If

                Case "GetMasterGrainSlabPricing"
                    ' This is called without a window check, so the helper receives Nothing when
                    ' the request carries no window.
                    dblResult = GetMasterGrainSlabPricing(unit)

                    ' Price for the standard grille space, summed over the glass of the unit
                Case "GetStandardGlassGrillePrice"
                    Dim win As Window = CType(CType(Params, NonCS_Pricing.CustomPricingFunctionParam).Window, Window)
                    ' 999999 is returned when the window, grille application, grille pattern or
                    ' required size is missing. Once the lookup keys are built, it is reset to 0
                    ' and prices are summed per glass.
                    Dim sngVal As Single = 999999
                    Dim strSize As String
                    Dim strGrillePrimary As String
                    Dim strGrilleSecondary As String
                    Dim oGlass As Glass

                    If Not win Is Nothing Then
                        If Not win.Grilleapp Is Nothing Then
                            If Not win.Grillepattern Is Nothing Then
                                strSize = CommonConstants.GetQuestionCurrentBackEndValue(win, qgDOORPANEL, qDOORPANELGLASSSIZE, True, "")
                                ' The door panel glass size is preferred, and the sidelite glass
                                ' size is used only when the door value is empty.
                                If (Len(strSize) = 0) Then strSize = CommonConstants.GetQuestionCurrentBackEndValue(win, qgSIDELITEPANEL, qSIDELITEGLASSSIZE, True, "")
                                ' Door units (ProductType 1) continue without a size because their
                                ' primary key uses the window type instead.
                                If Len(strSize) > 0 Or win.ProductType = 1 Then
                                    strGrillePrimary = ""
                                    Dim strGlassSize As String = ""
                                    strGrilleSecondary = ""

                                    strGrillePrimary = strSize
                                    If win.ProductType = 1 Then strGrillePrimary = win.WindowType.ToString
                                    ' The primary key joins size or type, GAI and GPI with "::".
                                    ' For example, size S with GAI 2 and GPI 1 gives "S::2::1".
                                    strGrillePrimary = strGrillePrimary & "::" & win.Grilleapp.GAI & "::" & win.Grillepattern.GPI

                                    'Get the glass species
                                    If Not win.Grilleapp Is Nothing Then
                                        If win.Grilleapp.Questions.Count > 0 Then
                                            ' Despite its name, strGlassSize holds the grille
                                            ' application's Glass Type answer, which is the third
                                            ' lookup key.
                                            strGlassSize = CommonConstants.GetQuestionCurrentBackEndValue(win.Grilleapp, qGLASS_GLASSTYPE, True, "")
                                        End If
                                    End If
                                    ' For GAI 4, the grille color is added to that key, giving
                                    ' "type::color".
                                    If win.Grilleapp.GAI = 4 Then
                                        strGlassSize = strGlassSize & "::" & _
                                                 CommonConstants.GetQuestionCurrentBackEndValue(win.Grilleapp, "Grille Color", True, "")
                                    End If

                                    ' These values are saved so each glass starts again from the
                                    ' same glass key and an empty secondary key.
                                    Dim strTableSearch As String = strGlassSize
                                    Dim strAttrImplode As String = strGrilleSecondary
                                    sngVal = 0
                                    For Each oGlass In win.glass
                                        strGlassSize = strTableSearch

                                        strGrilleSecondary = strAttrImplode
                                        ' A pattern not listed here leaves the secondary key
                                        ' empty, so the glass adds nothing to the sum.
                                        Select Case win.Grillepattern.GPI
                                            Case 1, 25 '2W2H (Full Grid), Standing Seam

                                                strGrilleSecondary = oGlass.Questions("Number Wide").CurrentAnswerBackendName & "::" & oGlass.Questions("Number High").CurrentAnswerBackendName

                                            Case 2 '2H2V (Horizontal Bar + Vertical Bar)

                                                strGrilleSecondary = oGlass.Questions("Horizontal Bars").CurrentAnswerBackendName & "::" & oGlass.Questions("Vertical Bars").CurrentAnswerBackendName

                                            Case 5 'Perimeter

                                                strGrilleSecondary = oGlass.Questions("Number Wide").CurrentAnswerBackendName & "::" & oGlass.Questions("Number High").CurrentAnswerBackendName

                                            Case 10, 11, 12, 15 'Radius/Spoke 1/2, 3/4, 1, 3

                                                strGrilleSecondary = ""
                                                ' The Wide/High pair ends with "::" so that the
                                                ' radius bar count can be appended directly.
                                                If oGlass.Questions("Number Wide").Visible And oGlass.Questions("Number High").Visible = True Then
                                                    strGrilleSecondary = oGlass.Questions("Number Wide").CurrentAnswerBackendName & "::" & oGlass.Questions("Number High").CurrentAnswerBackendName & "::"
                                                End If
                                                If Not oGlass.Questions("Number of Radius Bars") Is Nothing Then
                                                    If oGlass.Questions("Number of Radius Bars").Visible = True Then
                                                        strGrilleSecondary = strGrilleSecondary & CStr(oGlass.Questions("Number of Radius Bars").CurrentFloatValue)
                                                    End If
                                                End If

                                                If Not oGlass.Questions("Number of Spokes") Is Nothing Then
                                                    If oGlass.Questions("Number of Spokes").Visible = True Then
                                                        ' When Wide/High are hidden and there are no visible
                                                        ' radius bars, this gives a leading "::", for
                                                        ' example "::8" for 8 spokes.
                                                        strGrilleSecondary = strGrilleSecondary & "::" & CStr(oGlass.Questions("Number of Spokes").CurrentFloatValue)
                                                    End If
                                                End If

                                                If Not oGlass.Questions("Hub Type") Is Nothing Then
                                                    If oGlass.Questions("Hub Type").Visible = True Then
                                                        strGrilleSecondary = strGrilleSecondary & "::" & oGlass.Questions("Hub Type").CurrentAnswerBackendName
                                                    End If
                                                End If

                                                ' Mid from position 3 drops the leading "::", so
                                                ' "::8" becomes "8".
                                                If strGrilleSecondary.StartsWith("::") Then
                                                    strGrilleSecondary = Mid(strGrilleSecondary, 3)
                                                End If

                                        End Select

                                        ' A glass is priced only when both keys are non-empty, and
                                        ' each price found is added to the running total for the
                                        ' window.
                                        If Len(strGlassSize) > 0 And Len(strGrilleSecondary) > 0 Then
                                            sngVal += win.LookupPricingAttr(strGrillePrimary, "1", strGlassSize, strGrilleSecondary)
                                        End If

                                    Next
                                End If
                            End If
                        End If
                    End If

                    ' Returning here bypasses dblResult, so this case's total or its sentinel is
                    ' returned directly.
                    Return sngVal

                Case Else

                    ' Names this class does not handle are left to the base implementation.
                    Return MyBase.CustomValue(FunctionName, Params)
            End Select
        End If
        Return dblResult
    End Function

    ' This function allows for information to be carried from one variable to another
    '''''''''''''''''''''''''''''''''''''''''''''
    ' VSA will not populate pricing variables for a QUOTE, so you will need to duplicate them in VSA
    ' and then write custom functions in PK library to get back the correct values of the variables.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    Protected Overrides Function CalculateOtherPricingVariable(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single

        'This function is used when we have a dimension variable within the model, that we want to manipulate.
        ' You can pass back either a string formatted with the appropriate decimal or fraction representions, or can just
        ' specify a numeric value. If the PreRoundPrecision is set to .0001, then just specify a string. If set
        ' to something other than .0001, like ".0625", you'll need to return a numeric value.
        MyBase.CalculateOtherPricingVariable(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)

        ' For doors, the table is read with the smaller frame dimension as its height and the
        ' larger as its width. For example, width 36 and height 80 give 36 for "Frame Height" and
        ' 80 for "Frame Width", whatever the orientation.
        If unit.ProductType = 1 Then ' Door
            Select Case BackendName

                Case "Frame Height"
                    ' table value is set to Smaller Dimension
                    Dim width As Single = 0.0
                    Dim height As Single = 0.0
                    width = GetFrameDimension(unit, "Frame Width")
                    height = GetFrameDimension(unit, "Frame Height")
                    If height > width Then
                        Return width
                    Else
                        Return height
                    End If
                Case "Frame Width"
                    ' Table value is set to Larger Dimension
                    Dim width As Single = 0.0
                    Dim height As Single = 0.0
                    width = GetFrameDimension(unit, "Frame Width")
                    height = GetFrameDimension(unit, "Frame Height")
                    If height > width Then
                        Return height
                    Else
                        Return width
                    End If
            End Select
        End If
        Select Case BackendName
            ' Glass dimensions are calculated for every product type, not only doors.
            Case "GlassHeightCalculated"
                Return CalcGlassHeight(unit)
            Case "GlassWidthCalculated"
                Return CalcGlassWidth(unit)
        End Select

        'Return General Discount Multiplier
        If unit.SeriesID = 20 Then
            ' The general discount is turned into a multiplier only for series 20 and only when
            ' the window has a ParentCommon. For example, a value of 0.15 gives 0.85.
            Select Case BackendName
                Case "General Discount"
                    If Not unit.ParentCommon Is Nothing Then
                        Dim oReturnBT As Single = 0
                        ' "1 -" converts the values to a multiplier
                        oReturnBT = 1 - GetGeneralDiscountValue(unit.ParentCommon)
                        Return oReturnBT
                    End If
            End Select
        End If


    End Function

    ''' <summary>
    ''' Derives the glass height as the frame height minus an allowance. The allowance depends on
    ''' the series, has an extra 0.3125 for all-PVC sills on product types 24 to 26, and is replaced
    ''' by a fixed amount for doors. For example, series 2, product type 24 with an all-PVC sill and
    ''' frame height 80 gives 80 - (9.625 + 0.3125) = 70.0625. A series not listed keeps an
    ''' allowance of 0, plus any sill adjustment.
    ''' </summary>
    Private Function CalcGlassHeight(ByVal unit As AWindow) As Single
        Dim glassHeight As Single = 0.0F
        Dim frameHeight As Single = 0.0F
        Dim sillAdj As Single = 0.0F

        'Determine if we need to add .3125 for all PVC sill
        Select Case unit.ProductType

            Case 24, 25, 26
                ' Upper-casing and a substring test make the sill match independent of case and of
                ' any trailing wording in the answer.
                Dim SillType As String = GetAnswerBackendName(unit, qgFRAME, qFRAME_SILLTYPE).ToUpper
                If SillType.Contains("ALL PVC SILL") Then '"ALL PVC SILL W/O MULLION CAP" 
                    sillAdj = 0.3125F
                End If
        End Select

        frameHeight = GetFrameDimension(unit, "Frame Height")
        'Determine base value
        Select Case unit.SeriesID
            Case 2, 6, 19 'PPG, PPL, PPDM
                glassHeight = 9.625F
            Case 4, 5 'PPXR, PPXF
                glassHeight = 7.5625F
            Case 21, 22 'SLV, SLF
                glassHeight = 7.875F
                ' These series cancel the sill adjustment. This works only because the
                ' product-type check above has already run.
                sillAdj = 0
            Case 23, 24 'IBU, IBY
                glassHeight = 9.9375F
                sillAdj = 0
        End Select

        ' The sill adjustment is added after the series base value has been chosen.
        glassHeight += sillAdj

        ' A door replaces the whole allowance, including any sill adjustment. For example, an
        ' aluminum frame with a "(K-" base color and frame height 80 gives 80 - 3.6875 = 76.3125.
        If unit.ProductType = 1 Then
            ' A wood transom frame keeps the value calculated above
            Dim strFrameMaterial As String = GetAnswerBackendName(unit, qgFRAME, "Exterior Frame Material").ToUpper
            Dim strTFrameMaterial As String = GetAnswerBackendName(unit, qgFRAME, "Transom Frame Material").ToUpper
            ' A wood transom frame keeps the series value. Aluminum frames take 3.6875 or 3.0
            ' depending on the base color, and other materials take 3.0.
            If Not strTFrameMaterial.Contains("WOOD") = True Then
                If strFrameMaterial.Contains("ALUM") = True Then
                    Dim strBaseColor As String = GetAnswerBackendName(unit, "Base Color", "Exterior Aluminum Base Color").ToUpper
                    If strBaseColor.Contains("(K-") Then
                        glassHeight = 3.6875F
                    Else
                        glassHeight = 3.0F
                    End If
                Else
                    glassHeight = 3.0F
                End If
            End If
        End If

        ' The result can be zero or negative when the frame height is smaller than the allowance,
        ' because nothing here limits it.
        Return (frameHeight - glassHeight)


    End Function

End Class
