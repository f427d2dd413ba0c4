Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Math
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

#Region "Private Constants"

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Builds the same "width X height" label as GetDoorSize_OldLogic, but from ready-made call
    ''' height and width strings, with no jamb or custom-width search.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetDoorSizeString(ByVal strCallHeight As String, ByVal strCallWidth As String) As String
        Dim strReturn As String = ""
        Try

            'with new logic, we assume that our height is always an AP value, and just require concatenating the width

            Select Case strCallHeight
                Case "79", "80", "Custom 79", "Custom Frame Height 79"
                    Select Case strCallWidth
                        Case "12"
                            strReturn = "12 X 80"
                        Case "14"
                            strReturn = "14 X 80"
                        Case "24"
                            strReturn = "24 X 80"
                        Case "28"
                            strReturn = "28 X 80"
                        Case "30"
                            strReturn = "30 X 80"
                        Case "32"
                            strReturn = "32 X 80"
                        Case "34"
                            strReturn = "34 X 80"
                        Case "36"
                            strReturn = "36 X 80"
                        Case "42"
                            strReturn = "42 X 80"
                        Case Else
                            strReturn = strCallWidth & " X 80"
                    End Select
                Case "84", "Custom 84", "Custom Frame Height 84"
                    Select Case strCallWidth
                        Case "12"
                            strReturn = "12 X 84"
                        Case "14"
                            strReturn = "14 X 84"
                        Case "24"
                            strReturn = "24 X 84"
                        Case "28"
                            strReturn = "28 X 84"
                        Case "30"
                            strReturn = "30 X 84"
                        Case "32"
                            strReturn = "32 X 84"
                        Case "34"
                            strReturn = "34 X 84"
                        Case "36"
                            strReturn = "36 X 84"
                        Case "42"
                            strReturn = "42 X 84"
                        Case Else
                            strReturn = strCallWidth & " X 84"
                    End Select
                Case "95", "Custom 95", "Custom Frame Height 95"
                    Select Case strCallWidth
                        Case "12"
                            strReturn = "12 X 95"
                        Case "14"
                            strReturn = "14 X 95"
                        Case "24"
                            strReturn = "24 X 95"
                        Case "28"
                            strReturn = "28 X 95"
                        Case "30"
                            strReturn = "30 X 95"
                        Case "32"
                            strReturn = "32 X 95"
                        Case "34"
                            strReturn = "34 X 95"
                        Case "36"
                            strReturn = "36 X 95"
                        Case "42"
                            strReturn = "42 X 95"
                        Case Else
                            strReturn = strCallWidth & " X 95"
                    End Select
                Case Else
                    'if there is anything that includes the packaging height, then remove everything after the first space.
                    If strCallHeight.Contains(" ") Then
                        ' IndexOf is zero-based and Mid is one-based, so this keeps the text
                        ' before the first space.
                        strCallHeight = Mid(strCallHeight, 1, strCallHeight.IndexOf(" "))
                    End If


                    'SPECIAL DOOR CHECK:  Sizes after 10/2008 look like this: 36 X 75 7/8.  For the 3068, unfortunately, the 
                    '                     width has to change depending on the door size because the pair in the shipping
                    '                     container needs to be able to fit into the container with a given overall width.
                    '                     Therefore, they introduced the following size names: 16, 30, and 35 for the 3068.
                    '                     For the width here, we are ascertaining what we need to be in order to properly
                    '                     use the semi-custom openings.
                    If strCallHeight = "76" Then
                        Dim intNewCallWidth As Integer = 0
                        If Val(strCallWidth) < 35 And Val(strCallWidth) >= 29 Then
                            intNewCallWidth = 29
                        ElseIf Val(strCallWidth) < 29 And Val(strCallWidth) >= 14 Then
                            intNewCallWidth = 14
                        ElseIf Val(strCallWidth) < 14 Then
                            intNewCallWidth = 12
                        Else
                            intNewCallWidth = 35
                        End If
                        strCallWidth = intNewCallWidth.ToString
                    End If
                    strReturn = strCallWidth & " X " & strCallHeight


            End Select

        Catch ex As Exception
            strReturn = ""
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds a "width X height" size label from the call width and call height answers. It returns
    ''' "" when either answer is unset. ForceDownSizeForCustom rounds odd widths down to even.
    ''' </summary>
    Private Function GetDoorSize_OldLogic(ByVal oWindow As Window, Optional ByVal ForceDownSizeForCustom As Boolean = False) As String
        Dim sCallWidth As Dimension = oWindow.Dimensions("Call Width")
        Dim sCallHeight As Dimension = oWindow.Dimensions("Call Height")


        Dim strReturn As String = ""

        If sCallHeight.CurrentAnswer Is Nothing Or sCallWidth.CurrentAnswer Is Nothing Then
            Return strReturn
        End If

        Dim strSizeHeight As String
        If oWindow.ProductType = ProductTypes.Translate Then
            strSizeHeight = sCallHeight.CurrentAnswer.DisplayName
        Else
            ' Non-Translate products drop the last character of the height display name. Translate
            ' products use the display name unchanged.
            strSizeHeight = sCallHeight.CurrentAnswer.DisplayName.Remove(sCallHeight.CurrentAnswer.DisplayName.Length - 1)
        End If

        '' we need this check to grab the display name for custom answers (like custom h.h. stuff)
        If sCallHeight.CurrentAnswer.BackendName.Contains("Custom Frame Height") Then
            ' Chr(34) is the double-quote character. The height is cut to the backend name before
            ' the first quote so it matches the "Custom Frame Height" cases below.
            strSizeHeight = Mid(sCallHeight.CurrentAnswer.BackendName, 1, InStr(sCallHeight.CurrentAnswer.BackendName, Chr(34)) - 1)
        End If

        'PT# 157 Convert "75 7/8"" to "76" to add 1" pack height instead of have it on the door (make door be 7/8" shorter)
        If strSizeHeight.Contains("75 7/8") Or sCallHeight.CurrentAnswer.FloatValue = -96 Then strSizeHeight = "76"
        ' The 1.25 default is applied last inside the Try. An error raised while reading the
        ' questions skips it and leaves the thickness at whatever was reached, possibly 0.
        Dim sngJambThickness As Single = 0
        Try
            If oWindow.QuestionGroups(qgFRAME) IsNot Nothing AndAlso _
              oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS) IsNot Nothing AndAlso _
              oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS).CurrentAnswer IsNot Nothing Then

                sngJambThickness = CSng(oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS).CurrentAnswer.FloatValue)
            End If

            If oWindow.QuestionGroups("Unit Type") IsNot Nothing AndAlso _
              oWindow.QuestionGroups("Unit Type").Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD) IsNot Nothing AndAlso _
              oWindow.QuestionGroups("Unit Type").Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD).CurrentAnswer IsNot Nothing Then

                Select Case oWindow.QuestionGroups("Unit Type").Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD).CurrentAnswerBackendName
                    Case "Continuous-Structural"
                        'no adust needed here
                    Case "Box to Box - Modular", "Double-Jamb Continuous"
                        'double the frame thickness due to the fact that they are each a separate frame with a mulling seam between them
                        sngJambThickness *= 2
                End Select
            End If

            'have to default to a 1-1/4" thickness when nothing is set
            If sngJambThickness = 0 Then sngJambThickness = 1.25

        Catch ex As Exception

        End Try


        Dim strSizeWidth As String
        If Not sCallWidth.CurrentAnswer.BackendName.Contains("Custom") Then
            strSizeWidth = sCallWidth.CurrentAnswer.DisplayName
        Else
            ' Find the largest answer that is less than or equal to SafeCallSize and set that answer to the current answer
            Dim sCustomWidth As String = ""
            ' Scans the visible call width answers for the largest that fits the measured frame or
            ' panel width.
            For Each ans As Answer In sCallWidth.Answers.GetVisibleAnswers
                'for custom religion, we do need to also check to see if the frame width will fit into the extent of this size
                Dim sngSafeCallSize As Single = 0
                ' When a panel width is set, the frame width (or the panel width for glass doors)
                ' is used with no jamb deduction. Otherwise the jamb is taken off the frame width.
                ' Example: frame 36, jamb 1.25 gives 34.75.
                If oWindow.Dimensions("Panel Width").Value <> 0 Then
                    If oWindow.BaseProductType <> ProductTypes.GlassDoor Then
                        sngSafeCallSize = oWindow.Dimensions("Frame Width").Value
                    Else 'PT# 2953
                        sngSafeCallSize = oWindow.Dimensions("Panel Width").Value
                    End If
                ElseIf oWindow.Dimensions("Frame Width").Value <> 0 Then
                    sngSafeCallSize = oWindow.Dimensions("Frame Width").Value
                    sngSafeCallSize = sngSafeCallSize - sngJambThickness
                End If
                If oWindow.ProductType = ProductTypes.CustomDoor And sngSafeCallSize <= (18 + 0.75) Then
                    '3968 is the only pd that is only 18" wide and ends up with a call width of 14", 
                    '   So, we can exclude the 12" width from the potential options since we have no width 12"
                    '   IE - This will be availble for 14" - 14 7/8" frameWidth, but
                    sCustomWidth = "14""15.25"   '4" + 1/4" + 11" +1/4" + 3" + 3/8" =  14" + 15 1/4". The two 1/4" frame thickness (3/8" out of square) adds to the total width that we are checking.
                    'Note:  If width is at least large enough to fit two frames but smaller than what we can measure in, we could indicate to put each frame in a separate box...
                    '        Just consider that a matter for recommendation
                ElseIf ans.Visible And ans.FloatValue <= sngSafeCallSize And ans.FloatValue > 0 Then
                    ' The first fitting answer is kept as is. Later answers replace it only if
                    ' they pass the multi-frame check below. The last one to pass wins, so the
                    ' result is the largest only when the visible answers come in ascending order.
                    If sCustomWidth.Length = 0 Then
                        sCustomWidth = ans.BackendName
                        Continue For
                    End If

                    Dim intFrameQty As Integer = 1
                    Select Case oWindow.BaseProductType
                        Case ProductTypes.BayWindow, ProductTypes.BowWindow
                            intFrameQty = 2
                        Case ProductTypes.FlankingBay
                            intFrameQty = 3
                        Case ProductTypes.FlankingBow
                            intFrameQty = 4
                    End Select


                    Dim sngNewCallSizePossibility As Single = 0
                    If sngSafeCallSize = 0 Then
                        'get it based on the frame width
                        sngNewCallSizePossibility = oWindow.Dimensions("Frame Width").Value
                    Else
                        ' CInt rounds to the nearest whole number (ties to even) rather than
                        ' truncating. Example: safe size 34.75, jamb 1.25, one frame gives 35 +
                        ' 2.5 + 0.125 = 37.625. For a bay (two frames) it gives 70 + 2.5 + 0.125 =
                        ' 72.625.
                        sngNewCallSizePossibility = ((CInt(sngSafeCallSize) * intFrameQty) + (sngJambThickness * 2)) + 1 / 8
                    End If


                    'the check is per the individual frame maximums here
                    If sCallWidth.Answers(ans.BackendName).FloatValue <= sngNewCallSizePossibility Then
                        sCustomWidth = ans.BackendName
                    End If
                End If
            Next

            ' When no answer fits, the width falls back to "Custom" rather than returning no size.
            If sCustomWidth.Length > 0 Then
                strSizeWidth = sCallWidth.Answers(sCustomWidth).DisplayName
            Else
                ' PT# 2046   Only return a valid door size when the height and width of the parts are less than the max size allowed...
                ''UPDATE 4390:  Changed to always default to custom to allow for the most flexibility for all programs.
                strSizeWidth = "Custom"
            End If
            ' Without internal options, any width containing "28" is shown as "24".
            If strSizeWidth.Contains("28") AndAlso _
               Not IsInternalOptionsEnabled(oWindow) Then
                strSizeWidth = strSizeWidth.Replace("28", "24")
            End If
        End If


        ' Keeps only the first two characters, e.g. "36 1/2" becomes "36". Translate products and
        ' "Custom" keep the full text.
        If oWindow.ProductType <> ProductTypes.Translate AndAlso strSizeWidth <> "Custom" Then
            If strSizeWidth.Length >= 2 Then
                strSizeWidth = strSizeWidth.Remove(2)
            Else
                strSizeWidth = strSizeWidth.Remove(strSizeWidth.Length - 1)
            End If
        End If

        'per 1883, uneven doors should be converted to the next lowest even number unless this is a 3035.
        If ForceDownSizeForCustom AndAlso _
           Val(strSizeWidth) Mod 2 = 1 Then

            If Val(strSizeWidth) = 35 AndAlso Val(strSizeHeight) = 76 Then
                'don't modify this one, this needs to stay this size
            ElseIf Val(strSizeWidth) = 29 AndAlso Val(strSizeHeight) = 76 Then
                'don't modify this one, this needs to stay this size
            Else
                strSizeWidth = (Val(strSizeWidth) - 1).ToString
            End If


        End If


        ' Every listed width gives the same text as Case Else. Only the height label varies, and
        ' heights 79 and 80 are both shown as 80. Height 76 is handled only under Case Else.
        Select Case strSizeHeight
            Case "79", "80", "Custom 79", "Custom Frame Height 79"
                Select Case strSizeWidth
                    Case "12"
                        strReturn = "12 X 80"
                    Case "14"
                        strReturn = "14 X 80"
                    Case "24"
                        strReturn = "24 X 80"
                    Case "28"
                        strReturn = "28 X 80"
                    Case "30"
                        strReturn = "30 X 80"
                    Case "32"
                        strReturn = "32 X 80"
                    Case "34"
                        strReturn = "34 X 80"
                    Case "36"
                        strReturn = "36 X 80"
                    Case "42"
                        strReturn = "42 X 80"
                    Case Else
                        strReturn = strSizeWidth & " X 80"
                End Select
            Case "84", "Custom 84", "Custom Frame Height 84"
                Select Case strSizeWidth
                    Case "12"
                        strReturn = "12 X 84"
                    Case "14"
                        strReturn = "14 X 84"
                    Case "24"
                        strReturn = "24 X 84"
                    Case "28"
                        strReturn = "28 X 84"
                    Case "30"
                        strReturn = "30 X 84"
                    Case "32"
                        strReturn = "32 X 84"
                    Case "34"
                        strReturn = "34 X 84"
                    Case "36"
                        strReturn = "36 X 84"
                    Case "42"
                        strReturn = "42 X 84"
                    Case Else
                        strReturn = strSizeWidth & " X 84"
                End Select
            Case "95", "Custom 95", "Custom Frame Height 95"
                Select Case strSizeWidth
                    Case "12"
                        strReturn = "12 X 95"
                    Case "14"
                        strReturn = "14 X 95"
                    Case "24"
                        strReturn = "24 X 95"
                    Case "28"
                        strReturn = "28 X 95"
                    Case "30"
                        strReturn = "30 X 95"
                    Case "32"
                        strReturn = "32 X 95"
                    Case "34"
                        strReturn = "34 X 95"
                    Case "36"
                        strReturn = "36 X 95"
                    Case "42"
                        strReturn = "42 X 95"
                    Case Else
                        strReturn = strSizeWidth & " X 95"
                End Select
            Case Else
                'if there is anything that includes the packaging height, then remove everything after the first space.
                If strSizeHeight.Contains(" ") Then
                    ' IndexOf is zero-based and Mid is one-based, so this keeps the text before
                    ' the first space. Example: "75 7/8" becomes "75".
                    strSizeHeight = Mid(strSizeHeight, 1, strSizeHeight.IndexOf(" "))
                End If


                'SPECIAL DOOR CHECK:  Sizes after 10/2008 look like this: 36 X 75 7/8.  For the 3068, unfortunately, the 
                '                     width has to change depending on the door size because the pair in the shipping
                '                     container needs to be able to fit into the container with a given overall width.
                '                     Therefore, they introduced the following size names: 16, 30, and 35 for the 3068.
                '                     For the width here, we are ascertaining what we need to be in order to properly
                '                     use the semi-custom openings.
                If strSizeHeight = "76" Then
                    ' Widths for the 76 height fall into fixed buckets. Under 14 becomes 12, 14 to
                    ' 28 becomes 14, 29 to 34 becomes 29, and 35 or more becomes 35. Example: 30
                    ' becomes "29 X 76".
                    Dim intNewCallWidth As Integer = 0
                    If Val(strSizeWidth) < 35 And Val(strSizeWidth) >= 29 Then
                        intNewCallWidth = 29
                    ElseIf Val(strSizeWidth) < 29 And Val(strSizeWidth) >= 14 Then
                        intNewCallWidth = 14
                    ElseIf Val(strSizeWidth) < 14 Then
                        intNewCallWidth = 12
                    Else
                        intNewCallWidth = 35
                    End If
                    strSizeWidth = intNewCallWidth.ToString
                End If
                strReturn = strSizeWidth & " X " & strSizeHeight


        End Select
        Return strReturn

    End Function
    ''' <summary>
    ''' True only when the Unit Type group has the internal options question with backend answer
    ''' "YES" (case-insensitive). Any missing group, question or answer gives False.
    ''' </summary>
    Public Function IsInternalOptionsEnabled(ByVal ow As Window) As Boolean
        Dim blnIsEnabled As Boolean = False
        If ow IsNot Nothing AndAlso _
           ow.QuestionGroups("Unit Type") IsNot Nothing AndAlso _
           ow.QuestionGroups("Unit Type").Questions(qUNITINTERNALOPTIONS) IsNot Nothing AndAlso _
           ow.QuestionGroups("Unit Type").Questions(qUNITINTERNALOPTIONS).CurrentAnswer IsNot Nothing AndAlso _
           ow.QuestionGroups("Unit Type").Questions(qUNITINTERNALOPTIONS).CurrentAnswerBackendName.ToUpper = "YES" Then
            blnIsEnabled = True
        End If

        Return blnIsEnabled

    End Function


    ''' <summary>
    ''' Looks up the standard glass list price in attribute group 561, matched on two lookup codes
    ''' built from the window. Query errors are swallowed and end in the 999999 price.
    ''' </summary>
    Private Function GetStandardGlassListPrice(ByVal ow As Window) As Double
        Dim sCmd As String
        Dim dtHoldResuts As DataTable
        Dim drHoldRow As DataRow
        Dim dblHoldPrice As Double
        Dim strAttr1, strAttr2 As String
        Dim strGroupID As String
        Dim bolFoundOne As Boolean
        Dim bolIsCustom As Boolean = False
        If ow.ProductType = ProductTypes.CustomDoor Then
            bolIsCustom = True
        End If
        ' Single quotes are doubled so that a lookup code containing one stays inside its string
        ' literal in the query.
        strAttr1 = CSSharedFunctions.PanelToSizeFilterGlassSTD_GenerateLookupCode1(ow, bolIsCustom).Replace("'", "''")
        strAttr2 = CSSharedFunctions.PanelToSizeFilterGlassSTD_GenerateLookupCode2(ow, bolIsCustom).Replace("'", "''")


        strGroupID = "561"

        sCmd = "select attrvalue from attributes where groupid = " & strGroupID & " and attr1 = '" & strAttr1 & "' and attr2 = '" & strAttr2 & "'"
        bolFoundOne = False

        dblHoldPrice = 0
        Try
            dtHoldResuts = Nothing
            FillAttributeDataset(sCmd, dtHoldResuts)
            If dtHoldResuts IsNot Nothing Then
                For Each drHoldRow In dtHoldResuts.Rows
                    ' Val reads only a period as the decimal point and stops at a comma, so commas
                    ' are swapped first. Example: "12,50" becomes 12.5 instead of 12. When several
                    ' rows match, their prices are summed.
                    dblHoldPrice += Val(drHoldRow.Item(0).ToString().Replace(",", "."))
                    bolFoundOne = True
                Next
            End If
        Catch ex As Exception

        End Try
        ' When no row matched or the query failed, the price is 999999. GetIGPGlassPricing treats
        ' this as not priceable.
        If bolFoundOne = False Then
            dblHoldPrice = 999999
        End If


        Return dblHoldPrice
    End Function


    ''' <summary>
    ''' Prices IG glass as square feet times a rate, plus a fixed shape charge, plus a bump for
    ''' long, thin glass.
    ''' </summary>
    Private Function GetIGPGlassPricing(ByVal ow As Window) As Single
        Dim sngReturn As Single = 999999
        Dim sngHeight As Single
        Dim sngWidth As Single

        Dim sngAdditionalCost As Single

        Dim strGlassCode_Alias As String = ""
        Dim strGlassType_EO_Alias As String = ""
        Dim strGlassStyle_EO_Alias As String = ""
        Dim strSpacerColor_EO_Alias As String = ""
        Dim strWindowShape As String = ""


        'Monday, January 19, 2009
        'Additional glass for dual glazing option.
        Dim intDualGlazingMultiplier As Integer = 3

        FillGlassDataByWindow(ow, strGlassCode_Alias, _
                              strGlassType_EO_Alias, _
                              strGlassStyle_EO_Alias, _
                              strSpacerColor_EO_Alias, _
                              sngWidth, sngHeight, intDualGlazingMultiplier, _
                              sngAdditionalCost, _
                              strWindowShape)


        'PT# 610
        'added special logic so that when the glass is less than 10% of the width and height of the overall assembly,
        'we charge a little more.
        'This is because the installation time is about the same for a small glass as it is for a larger unit,
        'therefore, we should reflect savings when we have these larger glass units.
        'VALUE (NUMBER) BASED ON 1/23/09 QUOTE SHEET.  PERHAPS 10% MIGHT BE A LITTLE MUCH... MAY NEED TO REVISE TO A LOWER VALUE IF THE
        'PERCENTAGE PER FT2 PRICING SEEMS TO BE OFF BASED ON INSTALLER FEEDBACK.
        'NOTE:  THEY SPECIFIED THAT THIS LOGIC IS JUST FOR UNITS THAT CAN COME IN VARIABLE SIZES.  WE CAN OMIT THE A,B, AND C UNITS
        Dim sngPerDimensionBumpPrice As Single = 0
        ' Long, thin glass gets a bump. When the short side is under 10% of the long side it is
        ' 30%; under 20% it is 15%. Example: width 50, height 4 gives 30%; height 8 gives 15%. At
        ' exactly 10% (50 by 5) the 30% test fails and 15% applies. A zero dimension gets no bump.
        If Not sngWidth = 0 And Not sngHeight = 0 Then
            If sngWidth > sngHeight Then
                If sngWidth * 0.1 > sngHeight Then
                    'add 30%
                    sngPerDimensionBumpPrice = 0.3
                ElseIf sngWidth * 0.2 > sngHeight Then
                    'add 15%
                    sngPerDimensionBumpPrice = 0.15
                End If
            Else
                If sngHeight * 0.1 > sngWidth Then
                    sngPerDimensionBumpPrice = 0.3
                ElseIf sngHeight * 0.2 > sngWidth Then
                    sngPerDimensionBumpPrice = 0.15
                End If
            End If
        End If

        Dim intGlassType As CSSharedFunctions.IGP_Glass_Type = _
           CSSharedFunctions.GetIGP_Glass_Type(strGlassCode_Alias, strGlassType_EO_Alias, strGlassStyle_EO_Alias, strSpacerColor_EO_Alias)


        Dim intSurchargeType As CSSharedFunctions.IGP_Glass_Surcharge = CSSharedFunctions.IGP_Glass_Surcharge.None

        intSurchargeType = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(strGlassType_EO_Alias)

        Dim dblHoldGlassDBPrice As Double = 0

        ' A glass type of 9999 is priced as 999999, the same value used when no rate is found.
        If intGlassType = 9999 Then
            dblHoldGlassDBPrice = 999999
        Else
            dblHoldGlassDBPrice = GetIGPGlassPricingRate(intGlassType, intSurchargeType, intDualGlazingMultiplier)
        End If

        ' 999999 marks a unit that cannot be priced. The shape charge and bump below are still
        ' added to it, so an unpriced unit returns 999999 or more, and callers should test with >=
        ' rather than =.
        If dblHoldGlassDBPrice >= 999999 Then
            sngReturn = 999999
        Else
            Dim dblGlassSquareFeet As Double = CSSharedFunctions.GetIGPGlassSquareFeet(sngWidth, sngHeight)

            ' Rounded to cents. Math.Round rounds ties to even.
            sngReturn = CType(Math.Round((dblGlassSquareFeet * dblHoldGlassDBPrice), 2), Single)

        End If

        'Add designated add cost...
        Dim blnPerDistance As Boolean = False
        Dim sngAddPrice_Shape As Single = 0
        ' Double-hung gliders are charged by Shape. The full shape and any shape not listed add
        ' nothing.
        If ow.ProductType = ProductTypes.DoubleHungGlider Then
            If ow.Shape <> WindowTypes.WindowPPG_DH_Full Then
                Select Case ow.Shape
                    Case WindowTypes.WindowPPG_DH_Half_Left, WindowTypes.WindowPPG_DH_Half_Right
                        sngAddPrice_Shape = 38.33
                    Case WindowTypes.WindowPPG_DH_BigBend, WindowTypes.WindowPPG_DH_FlushBay, WindowTypes.SinglePatioDoor
                        sngAddPrice_Shape = 43.8
                    Case WindowTypes.WindowPPG_DH_HalfOval_Left
                        sngAddPrice_Shape = 60.23
                    Case WindowTypes.WindowPPG_DH_LBend
                        sngAddPrice_Shape = 68.99
                    Case WindowTypes.BowWindow_PPG_DH_Full, WindowTypes.WindowPPG_DH_Arch, WindowTypes.WindowPPG_DH_Oval, WindowTypes.WindowPPG_DH_EyeBrow
                        sngAddPrice_Shape = 93.08
                End Select
                blnPerDistance = True

            End If
        Else

            ' Other products are charged by the shape name from FillGlassDataByWindow. Only these
            ' exact uppercase names add a charge.
            Select Case strWindowShape
                Case "HALFMOON"
                    sngAddPrice_Shape = 60.23
                    blnPerDistance = True
                Case "OVAL" 'not triangle ellipse
                    sngAddPrice_Shape = 93.08
                    blnPerDistance = True
                Case "CAMBERTOP"
                    sngAddPrice_Shape = 93.08
                    blnPerDistance = True
                Case "SCROLLTOP"
                    sngAddPrice_Shape = 93.08
                    blnPerDistance = True
                Case "ARCH"
                    sngAddPrice_Shape = 93.08
                    blnPerDistance = True
            End Select
        End If


        sngReturn += sngAddPrice_Shape

        'add pulse charge here
        sngReturn += Math.Round(sngReturn * sngPerDimensionBumpPrice, 2)


        Return sngReturn
    End Function


#End Region


End Class
