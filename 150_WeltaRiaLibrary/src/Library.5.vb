' Derives sizes for bay, bow and arched windowsets from their named dimensions. Three CS functions
' compute bay or bow height, center unit width and projection: each checks the windowset and its
' windows, picks a formula by WSID, angle of deflection and NumberWide, and yields 0 when checks
' fail or no case matches. SetWindowSetDimension and SetWindowSetDimensionChangeLogic get the
' shape from GetWindowsetShape and dispatch by reflection to a method named after it. The Calc
' functions turn width, height, short side and radius into one another for arched shapes.
' GetRadiusfromWidth falls back to a width table when CSGetRadiusfromWidth gives 0.
#Region "Imports statements"


#End Region

Partial Public Class Library
    Inherits VSALibrary
#Region "  iQDataLayer Functions"
#Region "CS"
#Region "Get Side Overall Width from RO or J to J"
    ''' <summary>
    ''' Returns a bay or bow height chosen by WSID and by whether TipToTipTypes.All or JamToJam is
    ''' wanted. The function name is preset to 0, so any path that reaches End Function without a
    ''' Return yields 0. Bay cases are tried before bow cases, and the bow lookup runs only when the
    ''' bay step returned nothing.
    ''' </summary>
    Public Function CSgetBayBowOverallHeight(ByVal windowset As AWindowset, ByVal tiptotipType As TipToTipTypes) As Single
        CSgetBayBowOverallHeight = 0

        Dim arraybound As Boolean = True
        ' Validation runs only on the GrowSize path. arraybound stays True only if all of these
        ' are present: the windowset, its Overall Frame Height and Angle Of Deflection values, at
        ' least one window, and a positive Frame Height and Frame Width on every window. Any
        ' exception during the checks is caught and also clears arraybound, so the method then
        ' returns 0.
        If windowset.GrowSize = True Then
            Try
                If IsNothing(windowset) = True Then arraybound = False

                If IsNothing(windowset.Dimensions("Overall Frame Height").Value) = True Then arraybound = False

                If IsNothing(windowset.Dimensions("Angle Of Deflection").Value) = True Then arraybound = False
                If windowset.GrowSize <> True Then arraybound = False

                If windowset.Windows.Count <= 0 Then arraybound = False

                Dim win As Window
                For Each win In windowset.Windows
                    ' The loop stops at the first failing window, since later windows cannot set
                    ' arraybound back to True.
                    If IsNothing(win) = True Then arraybound = False : Exit For
                    If win.Dimensions("Frame Height").Value <= 0 Then arraybound = False
                    If win.Dimensions("Frame Width").Value <= 0 Then arraybound = False
                    If arraybound = False Then Exit For
                Next
            Catch e As Exception
                arraybound = False
            End Try

            'BEGIN CALCULATIONS HERE
            If arraybound = True Then
                Dim allValue As Double = 0
                Dim jamToJamValue As Double = 0
                Dim offset As Double = 1.5
                Dim CasementHeight, OverallFrameHeight As Double

                ' On this path the base height comes from window Item(1) alone; the loop above has
                ' required its Frame Height to be positive.
                CasementHeight = windowset.Windows.Item(1).Dimensions("Frame Height").Value
                OverallFrameHeight = windowset.Dimensions("Overall Frame Height").Value

                '******BAY CASES******
                If IsBay(windowset) = True Then
                    ' WSIDs 11030, 11080, 11240 and 11430 add the 1.5 offset to the window height,
                    ' and the others use it unchanged. JamToJam then adds 0.5 for 5240 and 5030
                    ' and 1 for the rest. Example: WSID 11030 with a Frame Height of 48 gives All
                    ' = 49.5 and JamToJam = 50.5. An unlisted WSID leaves both at 0.
                    Select Case windowset.WSID
                        Case 1030, 4030 'BayType30 '3030
                            allValue = (CasementHeight)
                            jamToJamValue = allValue + 1
                        Case 1240 'BayType40 '3040
                            allValue = (CasementHeight)
                            jamToJamValue = allValue + 1
                        Case 2030, 3030 'BayType52 '4052
                            allValue = (CasementHeight)
                            jamToJamValue = allValue + 1
                        Case 2240, 3240 'BayType55 '4055
                            allValue = (CasementHeight)
                            jamToJamValue = allValue + 1
                        Case 5240 'BayType68 '5068
                            allValue = (CasementHeight)
                            jamToJamValue = allValue + 0.5
                        Case 5030 'BayType77 '6077
                            allValue = (CasementHeight)
                            jamToJamValue = allValue + 0.5
                        Case 11030 'BayType91 '4091
                            allValue = (CasementHeight + offset)
                            jamToJamValue = allValue + 1
                        Case 11080 'BayType95 '5095
                            allValue = (CasementHeight + offset)
                            jamToJamValue = allValue + 1
                        Case 11240 'BayType97 '3097
                            allValue = (CasementHeight + offset)
                            jamToJamValue = allValue + 1
                        Case 11430 'BayType99 '6099
                            allValue = (CasementHeight + offset)
                            jamToJamValue = allValue + 1
                    End Select

                    ' A result of 0 or less is not returned; control falls through to the bow
                    ' check and, failing that, to the preset 0.
                    Select Case tiptotipType
                        Case TipToTipTypes.All
                            If allValue > 0 Then
                                Return allValue
                            End If
                        Case TipToTipTypes.JamToJam
                            If jamToJamValue > 0 Then
                                Return jamToJamValue
                            End If
                    End Select
                End If

                '******BOW CASES******
                If IsBow(windowset) = True Then
                    ' Bow cases subtract from the window height for JamToJam: 1 for 1245, 2245,
                    ' 3245 and 5245, and 0.5 for 11245, which first adds the 1.5 offset. Example:
                    ' 11245 with Frame Height 40 gives All = 41.5 and JamToJam = 41.
                    Select Case windowset.WSID
                        Case 1245 'BowType107 '4107
                            allValue = CasementHeight
                            jamToJamValue = allValue - 1
                        Case 2245, 3245 'BowType111 '5111
                            allValue = CasementHeight
                            jamToJamValue = allValue - 1
                        Case 5245 'BowType124 '6124
                            allValue = CasementHeight
                            jamToJamValue = allValue - 1
                        Case 11245 'BowType137 '5137
                            allValue = CasementHeight + offset
                            jamToJamValue = allValue - 0.5
                    End Select

                    Select Case tiptotipType
                        Case TipToTipTypes.All
                            If allValue > 0 Then
                                Return allValue
                            End If
                        Case TipToTipTypes.JamToJam
                            If jamToJamValue > 0 Then
                                Return jamToJamValue
                            End If
                    End Select
                End If

            End If
        Else
            ' Without GrowSize, bay cases start from Overall Frame Height and subtract the 1.5
            ' offset for the WSIDs beginning with 11 instead of adding it. No Try block guards
            ' this branch, so an exception from reading Item(1) or the dimensions reaches the
            ' caller.
            Dim allValue As Double = 0
            Dim jamToJamValue As Double = 0
            Dim offset As Double = 1.5
            Dim CasementHeight, OverallFrameHeight As Double

            CasementHeight = windowset.Windows.Item(1).Dimensions("Frame Height").Value
            OverallFrameHeight = windowset.Dimensions("Overall Frame Height").Value

            '******BAY CASES******
            If IsBay(windowset) = True Then
                ' Example: WSID 11240 with Overall Frame Height 50 gives All = 48.5 and JamToJam =
                ' 49.5, while WSID 5030 with 50 gives 50 and 50.5.
                Select Case windowset.WSID
                    Case 1030, 4030 'BayType30 '3030
                        allValue = (OverallFrameHeight)
                        jamToJamValue = allValue + 1
                    Case 1240 'BayType40 '3040
                        allValue = (OverallFrameHeight)
                        jamToJamValue = allValue + 1
                    Case 2030, 3030 'BayType52 '4052
                        allValue = (OverallFrameHeight)
                        jamToJamValue = allValue + 1
                    Case 2240, 3240 'BayType55 '4055
                        allValue = (OverallFrameHeight)
                        jamToJamValue = allValue + 1
                    Case 5240 'BayType68 '5068
                        allValue = (OverallFrameHeight)
                        jamToJamValue = allValue + 0.5
                    Case 5030 'BayType77 '6077
                        allValue = (OverallFrameHeight)
                        jamToJamValue = allValue + 0.5
                    Case 11030 'BayType91 '4091
                        allValue = (OverallFrameHeight - offset)
                        jamToJamValue = allValue + 1
                    Case 11080 'BayType95 '5095
                        allValue = (OverallFrameHeight - offset)
                        jamToJamValue = allValue + 1
                    Case 11240 'BayType97 '3097
                        allValue = (OverallFrameHeight - offset)
                        jamToJamValue = allValue + 1
                    Case 11430 'BayType99 '6099
                        allValue = (OverallFrameHeight - offset)
                        jamToJamValue = allValue + 1
                End Select

                Select Case tiptotipType
                    Case TipToTipTypes.All
                        If allValue > 0 Then
                            Return allValue
                        End If
                    Case TipToTipTypes.JamToJam
                        If jamToJamValue > 0 Then
                            Return jamToJamValue
                        End If
                End Select
            End If

            '******BOW CASES******
            If IsBow(windowset) = True Then
                ' The bow cases repeat the GrowSize branch and still read the height of window
                ' Item(1), not the overall height.
                Select Case windowset.WSID
                    Case 1245 'BowType107 '4107
                        allValue = CasementHeight
                        jamToJamValue = allValue - 1
                    Case 2245, 3245 'BowType111 '5111
                        allValue = CasementHeight
                        jamToJamValue = allValue - 1
                    Case 5245 'BowType124 '6124
                        allValue = CasementHeight
                        jamToJamValue = allValue - 1
                    Case 11245 'BowType137 '5137
                        allValue = CasementHeight + offset
                        jamToJamValue = allValue - 0.5
                End Select

                Select Case tiptotipType
                    Case TipToTipTypes.All
                        If allValue > 0 Then
                            Return allValue
                        End If
                    Case TipToTipTypes.JamToJam
                        If jamToJamValue > 0 Then
                            Return jamToJamValue
                        End If
                End Select
            End If
        End If

    End Function

#End Region
#Region "BayBow Radius"
    ''' <summary>
    ''' Returns the width of the center unit of a bay or bow: the overall frame width minus the
    ''' horizontal share of the side units, split over the center units where there are several. It
    ''' proceeds only when GrowSize is False. Any of these yields 0: a failed check, an unlisted
    ''' WSID, an angle other than 30 or 45, or a NumberWide outside the listed cases.
    ''' </summary>
    Function CSgetBayBowCenterWidthfromRO(ByVal windowset As AWindowset) As Single
        CSgetBayBowCenterWidthfromRO = 0
        Dim arraybound As Boolean = True
        Try
            If IsNothing(windowset) = True Then arraybound = False

            If IsNothing(windowset.Dimensions("Overall Frame Width").Value) = True Then arraybound = False

            If IsNothing(windowset.Dimensions("Angle Of Deflection").Value) = True Then arraybound = False
            ' GrowSize must be False here, so a windowset with GrowSize set always gets 0 from
            ' this function.
            If windowset.GrowSize <> False Then arraybound = False

            If windowset.Windows.Count <= 0 Then arraybound = False

            Dim win As Window
            For Each win In windowset.Windows
                If IsNothing(win) = True Then arraybound = False
                If win.Dimensions("Frame Width").Value <= 0 Then arraybound = False
                If win.Dimensions("Frame Height").Value <= 0 Then arraybound = False
                If arraybound = False Then Exit For
            Next
        Catch e As Exception
            arraybound = False
        End Try

        'BEGIN CALCULATIONS HERE
        If arraybound = True Then
            Dim returnVal As Double = 0
            ' Math.Cos expects radians, so each angle in degrees is multiplied by DegreesToRadians
            ' built from this Pi.
            Const Pi As Double = 3.141592654
            Dim DegreesToRadians As Double = (2 * Pi) / 360
            Dim CasementWidth, BottomSashWidth, OverallFrameWidth As Double

            ' The width of window Item(0) is the side width that every bay formula projects
            ' through the cosine of the deflection angle. Both side units are taken to have this
            ' width, hence the factor 2.
            BottomSashWidth = windowset.Windows.Item(0).Dimensions("Frame Width").Value
            CasementWidth = windowset.Windows.Item(1).Dimensions("Frame Width").Value
            OverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value

            '******BAY CASES******
            If IsBay(windowset) = True Then
                Select Case windowset.WSID
                    Case 11240 'BayType97 '3097
                        ' The angle is matched exactly against 30 and 45. For 11240, 3 wide gives
                        ' the whole remaining width, while 4 and 5 wide subtract a further 0.5 or
                        ' 1 and divide by 2 or 3. Example at 30 degrees with overall 100 and side
                        ' 30: 2 × 30 × 0.8660 = 51.96. So 3 wide is 100 − 0.5 − 51.96 − 3.722 =
                        ' 43.818, and 4 wide is (100 − 0.5 − 55.682 − 0.5) / 2 = 21.659.
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3
                                        returnVal = (OverallFrameWidth - 0.5 - (2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) - 3.722) '0.5 hinge projection
                                    Case 4
                                        returnVal = ((OverallFrameWidth - 0.5 - (((2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) + 3.722)) - 0.5) / 2)
                                    Case 5
                                        returnVal = ((OverallFrameWidth - 0.5 - (((2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) + 3.722)) - 1) / 3)
                                End Select
                            Case 45
                                Select Case windowset.NumberWide
                                    Case 3
                                        returnVal = (OverallFrameWidth - 0.5 - (2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) - 5.047)
                                    Case 4
                                        returnVal = ((OverallFrameWidth - 0.5 - (((2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) + 5.047)) - 0.5) / 2)
                                    Case 5
                                        returnVal = ((OverallFrameWidth - 0.5 - (((2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) + 5.047)) - 1) / 3)
                                End Select
                        End Select
                    ' For 11030 and 11430, NumberWide 3, 4 and 5 all use the undivided formula,
                    ' and the 45 degree constant is 4.047 rather than 11240's 5.047.
                    Case 11030 'BayType91 '4091
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - 0.5 - ((2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians)))) - 3.722)
                                End Select
                            Case 45
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - 0.5 - ((2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians)))) - 4.047)
                                End Select
                        End Select
                    ' WSID 11080 matches but sets nothing, so it yields 0.
                    Case 11080 'BayType95 '5095

                    Case 11430 'BayType99 '6099
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - 0.5 - (2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) - 3.722)
                                End Select
                            Case 45
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - 0.5 - (2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) - 4.047)
                                End Select
                        End Select
                End Select
                ' Only a positive result is returned; otherwise the bow block is tried and the
                ' function ends with its preset 0.
                If returnVal > 0 Then
                    Return returnVal
                End If
            End If

            '******BOW CASES******
            If IsBow(windowset) = True Then
                ' Only 11245 is handled. The divisor sums the cosines of each unit's turn angle,
                ' treating all units as one width. Example, 3 wide with overall 100: (100 − 1.524
                ' − 0.5) / (1 + 2 × cos 9°) = 97.976 / 2.97538 ≈ 32.93.
                Select Case windowset.WSID
                    Case 11245 'BowType137 '5137
                        Select Case windowset.NumberWide
                            Case 3
                                returnVal = (OverallFrameWidth - 1.524 - 0.5) / (1 + 2 * Math.Cos(9 * DegreesToRadians))
                            Case 4
                                returnVal = (OverallFrameWidth - 2.188 - 0.5) / (2 * (Math.Cos(4.5 * DegreesToRadians) + Math.Cos(13.5 * DegreesToRadians)))
                            Case 5
                                returnVal = (OverallFrameWidth - 2.837 - 0.5) / (1 + 2 * (Math.Cos(9 * DegreesToRadians) + Math.Cos(18 * DegreesToRadians)))
                        End Select
                End Select
                If returnVal > 0 Then
                    Return returnVal
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Uses the same checks and case table as CSgetBayBowCenterWidthfromRO, but every formula omits
    ''' the 0.5 taken from the overall width there. For the same inputs the result is therefore
    ''' larger by 0.5 for undivided bays, by 0.25 or about 0.167 for 4 and 5 wide 11240, and by 0.5
    ''' over the cosine sum for bows.
    ''' </summary>
    Function CSgetBayBowCenterWidthfromJtoJ(ByVal windowset As AWindowset) As Single
        CSgetBayBowCenterWidthfromJtoJ = 0
        Dim arraybound As Boolean = True
        Try
            If IsNothing(windowset) = True Then arraybound = False

            If IsNothing(windowset.Dimensions("Overall Frame Width").Value) = True Then arraybound = False

            If IsNothing(windowset.Dimensions("Angle Of Deflection").Value) = True Then arraybound = False
            If windowset.GrowSize <> False Then arraybound = False

            If windowset.Windows.Count <= 0 Then arraybound = False

            Dim win As Window
            For Each win In windowset.Windows
                If IsNothing(win) = True Then arraybound = False
                If win.Dimensions("Frame Width").Value <= 0 Then arraybound = False
                If win.Dimensions("Frame Height").Value <= 0 Then arraybound = False
                If arraybound = False Then Exit For
            Next
        Catch e As Exception
            arraybound = False
        End Try

        'BEGIN CALCULATIONS HERE
        If arraybound = True Then
            Const Pi As Double = 3.141592654

            Dim returnVal As Double = 0
            Dim DegreesToRadians As Double = (2 * Pi) / 360
            Dim CasementWidth, BottomSashWidth, OverallFrameWidth As Double

            BottomSashWidth = windowset.Windows.Item(0).Dimensions("Frame Width").Value
            CasementWidth = windowset.Windows.Item(1).Dimensions("Frame Width").Value
            OverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value

            '******BAY CASES******
            If IsBay(windowset) = True Then
                Select Case windowset.WSID
                    Case 11240 'BayType97 '3097
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3
                                        ' Example at 30 degrees with overall 100 and side 30: 100
                                        ' − 51.96 − 3.722 = 44.318, which is 0.5 above the RO
                                        ' result.
                                        returnVal = (OverallFrameWidth - (2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) - 3.722) '0.5 hinge projection
                                    Case 4
                                        returnVal = ((OverallFrameWidth - (((2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) + 3.722)) - 0.5) / 2)
                                    Case 5
                                        returnVal = ((OverallFrameWidth - (((2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) + 3.722)) - 1) / 3)
                                End Select
                            Case 45
                                Select Case windowset.NumberWide
                                    Case 3
                                        returnVal = (OverallFrameWidth - (2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) - 5.047)
                                    Case 4
                                        returnVal = ((OverallFrameWidth - (((2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) + 5.047)) - 0.5) / 2)
                                    Case 5
                                        returnVal = ((OverallFrameWidth - (((2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) + 5.047)) - 1) / 3)
                                End Select
                        End Select
                    Case 11030 'BayType91 '4091
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - ((2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians)))) - 3.722)
                                End Select
                            Case 45
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - ((2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians)))) - 4.047)
                                End Select
                        End Select
                    ' Matched but empty, so 11080 yields 0.
                    Case 11080 'BayType95 '5095

                    Case 11430 'BayType99 '6099
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - (2 * (BottomSashWidth * Math.Cos(30 * DegreesToRadians))) - 3.722)
                                End Select
                            Case 45
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        returnVal = (OverallFrameWidth - (2 * (BottomSashWidth * Math.Cos(45 * DegreesToRadians))) - 4.047)
                                End Select
                        End Select
                End Select
                If returnVal > 0 Then
                    Return returnVal
                End If
            End If

            '******BOW CASES******
            If IsBow(windowset) = True Then
                Select Case windowset.WSID
                    Case 11245 'BowType137 '5137
                        Select Case windowset.NumberWide
                            Case 3
                                ' Example: overall 100 gives 98.476 / 2.97538 ≈ 33.10.
                                returnVal = (OverallFrameWidth - 1.524) / (1 + 2 * Math.Cos(9 * DegreesToRadians))
                            Case 4
                                returnVal = (OverallFrameWidth - 2.188) / (2 * (Math.Cos(4.5 * DegreesToRadians) + Math.Cos(13.5 * DegreesToRadians)))
                            Case 5
                                returnVal = (OverallFrameWidth - 2.837) / (1 + 2 * (Math.Cos(9 * DegreesToRadians) + Math.Cos(18 * DegreesToRadians)))
                        End Select
                End Select
                If returnVal > 0 Then
                    Return returnVal
                End If
            End If

        End If
    End Function

#End Region

#Region "BayBow Projection"
    ''' <summary>
    ''' Returns how far a bay or bow projects, choosing a formula by WSID, deflection angle and
    ''' NumberWide. It returns 0 whenever the checks fail or no case sets a positive value. It takes
    ''' a Windowset rather than an AWindowset and does not look at GrowSize.
    ''' </summary>
    Function CSgetBayBowProjection(ByVal windowset As Windowset) As Single
        Dim arraycheck As Boolean = False

        Try
            ' arraycheck becomes True only if every window has a positive Frame Width and Frame
            ' Height and its parent windowset has an Angle Of Deflection value. An empty window
            ' collection leaves it False, and any exception sets it False.
            For Each win As Window In windowset.Windows
                If win.Dimensions("Frame Width").Value > 0 And win.Dimensions("Frame Height").Value > 0 AndAlso IsNothing(win.ParentWindowset.Dimensions("Angle Of Deflection").Value) = False Then
                    arraycheck = True
                Else
                    arraycheck = False : Exit For
                End If
            Next
        Catch
            arraycheck = False
        End Try
        If arraycheck = True Then

            Dim projection As Double
            Dim sideWidth As Double
            Dim centerWidth As Double

            ' Every projection formula below is driven by the width of window Item(0).
            sideWidth = windowset.Windows.Item(0).Dimensions("Frame Width").Value
            Select Case windowset.NumberWide
                Case 3
                    centerWidth = windowset.Windows.Item(1).Dimensions("Frame Width").Value
                Case 4
                    centerWidth = windowset.Windows.Item(1).Dimensions("Frame Width").Value + windowset.Windows.Item(2).Dimensions("Frame Width").Value
            End Select

            ' The three Select Case blocks test disjoint WSID lists, so at most one of them sets
            ' projection. WSIDs in none of them, such as 11080 or 11245, leave it 0.
            Select Case windowset.WSID
                Case 1030, 4030
                    ' The angle is compared exactly, as a Single, with 30 or 45. Any other angle
                    ' leaves the projection at 0 for these WSIDs.
                    Dim phi As Single = (windowset.Dimensions("Angle Of Deflection").CurrentAnswer.FloatValue)
                    If phi = 30 Then
                        ' 0.5 and 0.707106781 are sin 30° and sin 45°, so the depth is the side
                        ' width times the sine of the angle plus a per WSID constant. Example:
                        ' side 30 at 30 degrees gives 15 + 2.4238 = 17.4238.
                        projection = (sideWidth * (1 / 2) + 2.4238)
                    ElseIf phi = 45 Then
                        projection = (sideWidth * 0.707106781 + 3.4595)
                    End If
                Case 1240
                    Dim phi As Single = windowset.Dimensions("Angle Of Deflection").CurrentAnswer.FloatValue
                    If phi = 30 Then
                        projection = (sideWidth * (1 / 2) + 2.3144)
                    ElseIf phi = 45 Then
                        projection = (sideWidth * 0.707106781 + 3.3048)
                    End If
                Case 2030, 3030, 2240, 3240
                    Dim phi As Single = windowset.Dimensions("Angle Of Deflection").CurrentAnswer.FloatValue
                    If phi = 30 Then
                        projection = (sideWidth * (1 / 2) + 2.2171)
                    ElseIf phi = 45 Then
                        projection = (sideWidth * 0.707106781 + 2.8787)
                    End If
                Case 5240, 5030
                    Dim phi As Single = windowset.Dimensions("Angle Of Deflection").CurrentAnswer.FloatValue
                    If phi = 30 Then
                        ' Here a constant is added to the side width before multiplying by the
                        ' sine. Example: side 30 at 30 degrees gives (30 + 0.99949853) × 0.5 +
                        ' 1.30125 ≈ 16.801.
                        projection = ((sideWidth + 0.99949853) * (1 / 2) + 1.30125)
                    ElseIf phi = 45 Then
                        projection = ((sideWidth + 1.83137714) * 0.707106781 + 1.30125)
                    End If
            End Select

            Select Case windowset.WSID
                Case 11030, 11240, 11430
                    ' This block reads the angle from Dimensions(...).Value rather than
                    ' CurrentAnswer.FloatValue, and still matches only exactly 30 or 45.
                    If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                        projection = (sideWidth * (1 / 2) + 1.782)
                    ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                        projection = (sideWidth * 0.707106781 + 2.314)
                    End If
            End Select

            ' Bow projections sum sine weighted widths of successive units: 0.087155743,
            ' 0.173648178, 0.258819045, 0.342020143 and 0.422618262 are sin 5°, 10°, 15°, 20° and
            ' 25°. Each unit is sideWidth plus a WSID specific allowance, and Angle Of Deflection
            ' is not read here.
            Select Case windowset.WSID
                Case 1245
                    Select Case windowset.NumberWide
                        Case 4
                            ' Example: sideWidth 20 gives 20.9588 × 0.087155743 + 21.9794 ×
                            ' 0.258819045 + 0.886 ≈ 1.827 + 5.689 + 0.886 ≈ 8.40.
                            projection = (((sideWidth + 0.9588) * 0.087155743) + ((sideWidth + 1.9794) * 0.258819045) + 0.886)
                        Case 5
                            projection = (((sideWidth + 0.9588) * 0.173648178) + ((sideWidth + 1.9794) * 0.342020143) + 0.9409)
                        Case 6
                            projection = (((sideWidth + 0.9588) * 0.087155743) + ((sideWidth + 0.9588) * 0.258819045) + ((sideWidth + 1.9794) * 0.422618262) + 0.8313)
                    End Select
                Case 2245, 3245
                    Select Case windowset.NumberWide
                        Case 4
                            projection = (((sideWidth + 1.0258) * 0.087155743) + ((sideWidth + 0.5625) * 0.258819045) + 1.4586)
                        Case 5
                            projection = (((sideWidth + 1.0241) * 0.173648178) + ((sideWidth + 0.5629) * 0.342020143) + 1.4637)
                        Case 6
                            projection = (((sideWidth + 1.0258) * 0.087155743) + ((sideWidth + 1.0258) * 0.258819045) + ((sideWidth + 0.5629) * 0.422618262) + 1.4583)
                    End Select
                ' 5245 has no 6 wide case, so a 6 wide 5245 returns 0.
                Case 5245
                    Select Case windowset.NumberWide
                        Case 4
                            projection = (((sideWidth + 0.489173248) * 0.087155743) + ((sideWidth + 0.28180387) * 0.258819045) + 1.27535753)
                        Case 5
                            projection = (((sideWidth + 0.489173248) * 0.173648178) + ((sideWidth + 0.28180387) * 0.342020143) + 1.28) '16 rad. 1.28 proj.
                    End Select

            End Select

            ' A zero or negative projection falls through to the final Return 0.
            If projection > 0 Then
                Return projection
            End If
        End If

        Return 0

    End Function

#End Region

    ''' <summary>
    ''' Gets the shape from GetWindowsetShape, then looks up a public method named Fill plus the
    ''' enum member name on the runtime type, so a derived class can supply it; for example,
    ''' PartialSeventhRound gives FillPartialSeventhRound. The method is invoked with the windowset
    ''' as its one argument, and if none exists nothing happens. GetMethod by name alone throws
    ''' AmbiguousMatchException when the name is overloaded, and Invoke wraps exceptions from the
    ''' target in TargetInvocationException.
    ''' </summary>
    Public Sub SetWindowSetDimension(ByVal windowset As AWindowset)
        Dim shape As WindowTypes

        shape = GetWindowsetShape(windowset)

        Dim args(0) As Object
        Dim myMemberInfo As System.Reflection.MethodInfo
        args(0) = windowset

        'look to see if their is a code defined in CSCustomization that handels...
        myMemberInfo = Me.GetType.GetMethod("Fill" & shape.ToString)

        If Not IsNothing(myMemberInfo) Then
            myMemberInfo.Invoke(Me, args)
        End If

    End Sub
    ''' <summary>
    ''' Works like SetWindowSetDimension but looks for DimensionChangeLogic plus the shape name. It
    ''' passes the new dimension, the old dimension and the windowset in that order, so the target
    ''' must take exactly these three parameters or Invoke throws.
    ''' </summary>
    Public Sub SetWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim shape As WindowTypes

        shape = GetWindowsetShape(windowset)

        Dim args(2) As Object
        Dim myMemberInfo As System.Reflection.MethodInfo
        args(0) = NewDimension
        args(1) = OldDimension
        args(2) = windowset


        'look to see if their is a code defined in CSCustomization that handels...
        myMemberInfo = Me.GetType.GetMethod("DimensionChangeLogic" & shape.ToString)

        If Not IsNothing(myMemberInfo) Then
            myMemberInfo.Invoke(Me, args)
        End If
    End Sub
    ''' <summary>
    ''' Looks up the Shape attribute for a key such as "WSID 11030" in the table named by the Setup
    ''' Table global setting, passing "-" as the dimension name. Enum.Parse turns the text into a
    ''' WindowTypes member and throws if the text is Nothing, empty or neither a member name nor a
    ''' number; the name match is case sensitive.
    ''' </summary>
    Public Function GetWindowsetShape(ByVal windowset As AWindowset) As WindowTypes
        Dim WSID As String = "WSID " & windowset.WSID
        Dim AttributeName As String = "-"
        Dim Dimensionname As String = "-"

        Dim LookupTable As String = GetGlobalSystemSetting("Setup Table")

        AttributeName = "Shape"
        Dim LookupResult As String

        LookupResult = windowset.LookupAttribute(LookupTable, WSID, AttributeName, Dimensionname)
        Dim shape As WindowTypes

        shape = System.Enum.Parse(GetType(WindowTypes), LookupResult)

        Return shape
    End Function
    ''' <summary>
    ''' Returns the arc rise R − √(R² − (W/2)²) from Overall Frame Radius R and Overall Frame Width
    ''' W. PartialSeventhRound adds Overall Frame Short Side, and any other shape returns 0.
    ''' Example: R 30, W 48 and short side 10 give 30 − 18 + 10 = 22. When R is below W/2, Math.Sqrt
    ''' receives a negative number and returns NaN.
    ''' </summary>
    Public Function CalcHeight(ByVal windowset As AWindowset, ByVal shape As WindowTypes) As Single
        Dim minRad As Single
        Dim Radius As Single
        Dim ShortSide As Single
        Dim frameWidth As Single

        ' Each dimension is read only when the lookup returns an object, otherwise its local stays
        ' 0. PartialFifthRound ignores these locals and rereads the dimensions directly.
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            frameWidth = windowset.Dimensions("Overall Frame Width").Value
        End If


        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ShortSide = windowset.Dimensions("Overall Frame Short Side").Value
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Radius")) Then
            Radius = windowset.Dimensions("Overall Frame Radius").Value
        End If

        Select Case shape
            Case WindowTypes.PartialSeventhRound
                minRad = Radius - Math.Sqrt((Math.Pow(Radius, 2) - Math.Pow((frameWidth / 2), 2))) + 0 + ShortSide
            Case WindowTypes.PartialFifthRound
                minRad = windowset.Dimensions("Overall Frame Radius").Value - Math.Sqrt((Math.Pow(windowset.Dimensions("Overall Frame Radius").Value, 2) - Math.Pow((windowset.Dimensions("Overall Frame Width").Value / 2), 2)))
            Case Else
        End Select

        Return minRad
    End Function
    ''' <summary>
    ''' Returns a radius for the given arched shape, or 0 for an unlisted one. PartialSeventhRound
    ''' uses the chord W and the rise h = height − short side: R = (W² + 4h²) / (8h). Example: W 48,
    ''' height 22 and short side 10 give h 12 and (2304 + 576) / 96 = 30, undoing CalcHeight's
    ''' example. When h is 0 the floating point division gives an infinite or NaN result.
    ''' </summary>
    Public Function CalcRadius(ByVal windowset As AWindowset, ByVal shape As WindowTypes) As Single
        Dim minRad As Single
        Dim FrameWidth As Single
        Dim FrameHeight As Single
        Dim ShortSide As Single
        Dim Center As Single

        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            FrameWidth = windowset.Dimensions("Overall Frame Width").Value
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            FrameHeight = windowset.Dimensions("Overall Frame Height").Value
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ShortSide = windowset.Dimensions("Overall Frame Short Side").Value
        End If

        Select Case shape
            Case WindowTypes.PartialSeventhRound
                minRad = CSng(Math.Pow((FrameWidth), 2) + (4 * Math.Pow((FrameHeight - ShortSide), 2))) / (8 * (FrameHeight - ShortSide))
            Case WindowTypes.PartialFifthRound
                ' With a = W/2 and the full height H as the rise, R = a / sin(2·atan(H/a)).
                ' Example: W 48 and H 12 give atan 0.5 doubled, whose sine is 0.8, so R = 24 / 0.8
                ' = 30.
                minRad = ((((windowset.Dimensions("Overall Frame Width").Value) / 2) / Math.Sin(2 * Math.Atan(((windowset.Dimensions("Overall Frame Height").Value) / ((windowset.Dimensions("Overall Frame Width").Value) / 2))))))
            ' This case reads windowset.Width and Height, not the dimensions. Shapes taller than
            ' half their width get (W²/4 + H²) / W. Otherwise the circle through the chord, (H² +
            ' W²/4) / (2H), is enlarged by 20 percent. Example: W 48 and H 12 give (144 + 576) /
            ' 24 = 30, then 36.
            Case WindowTypes.GenericEllipse
                FrameWidth = windowset.Width
                FrameHeight = windowset.Height

                If FrameHeight > (FrameWidth / 2) Then
                    Center = ((Math.Pow((FrameWidth / 2), 2) + Math.Pow((FrameHeight), 2)) / FrameWidth)
                Else
                    Center = ((Math.Pow(FrameHeight, 2) + Math.Pow((FrameWidth / 2), 2)) / (FrameHeight * 2))
                    Center = Center + (Center * 0.2F)
                End If
                minRad = Center
            ' The branch test uses windowset.Width and Height minus the short side, while the
            ' formula rereads the dimensions. With a = W/2 and h the rise, √(a² + h²)/2 divided by
            ' cos(atan(h/a)) equals (a² + h²) / (2a). Example: a 20 and h 30 give 1300 / 40 =
            ' 32.5.
            Case WindowTypes.GenericDiameterQuad
                FrameWidth = windowset.Width
                FrameHeight = windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value
                'dont need to do the logic for the other equation assume it full width quarter

                If (FrameWidth / 2) <= FrameHeight Then
                    Center = ((Math.Sqrt(Math.Pow(windowset.Dimensions("Overall Frame Width").Value / 2, 2) + Math.Pow((windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value), 2)) / 2) / Math.Cos(Math.Atan((windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / (windowset.Dimensions("Overall Frame Width").Value / 2))))
                Else
                    ' When the rise is less than half the width, the radius is three quarters of
                    ' the width; for example, W 40 gives 30.
                    Center = (FrameWidth * 3) / 4
                End If

                minRad = Center
            ' Uses the dimension based width and height, and returns 0 unless both are positive.
            ' After the swap FrameWidth holds the larger value, and R = (H² + W²) / (2W). Example:
            ' 30 by 40 gives 2500 / 80 = 31.25, and a square 40 by 40 gives 40.
            Case WindowTypes.GenericCircle
                If FrameWidth > 0 And FrameHeight > 0 Then
                    If FrameWidth < FrameHeight Then
                        Dim prevHeight As Single
                        prevHeight = FrameHeight
                        FrameHeight = FrameWidth
                        FrameWidth = prevHeight
                    End If
                    minRad = (((Math.Pow((FrameHeight), 2) + 0 + Math.Pow((FrameWidth), 2))) / (2 * FrameWidth))
                End If
            Case Else
        End Select

        Return minRad
    End Function
    ''' <summary>
    ''' Returns the straight side length, reversing CalcHeight: √(R² − c²) plus height − R.
    ''' PartialSeventhRound uses half the width for c, so R 30, W 48 and height 22 give 18 − 8 = 10.
    ''' PartialSixthRound uses the full width, so R 30, W 18 and height 10 give 24 − 20 = 4. Other
    ''' shapes return 0.
    ''' </summary>
    Public Function CalcSide(ByVal windowset As AWindowset, ByVal shape As WindowTypes) As Single
        Dim side As Single
        Dim height As Single
        Dim frameWidth As Single
        Dim Radius As Single

        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            frameWidth = windowset.Dimensions("Overall Frame Width").Value
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            height = windowset.Dimensions("Overall Frame Height").Value
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Radius")) Then
            Radius = windowset.Dimensions("Overall Frame Radius").Value
        End If

        Select Case shape
            Case WindowTypes.PartialSeventhRound
                side = Math.Sqrt(Math.Pow(Radius, 2) - Math.Pow((frameWidth / 2), 2)) + (height - Radius)
            Case WindowTypes.PartialSixthRound
                side = Math.Sqrt(Math.Pow(Radius, 2) - Math.Pow((frameWidth), 2)) - (Radius - height)
        End Select

        Return side
    End Function
    ''' <summary>
    ''' After the swap Temp1 holds the larger value, and the sum of squares is divided by twice the
    ''' smaller, unlike the GenericCircle branch of CalcRadius. So 30 and 40 give 2500 / 60 ≈ 41.67.
    ''' A zero or negative input returns 0.
    ''' </summary>
    Public Function CalcMinRadius(ByVal Temp1 As Single, ByVal Temp2 As Single) As Single
        Dim minRad As Single
        If Temp1 > 0 And Temp2 > 0 Then
            If Temp1 < Temp2 Then
                Dim prevHeight As Single
                prevHeight = Temp2
                Temp2 = Temp1
                Temp1 = prevHeight
            End If
            minRad = (((Math.Pow((Temp2), 2) + 0 + Math.Pow((Temp1), 2))) / (2 * Temp2))
        End If

        Return minRad
    End Function
    ''' <summary>
    ''' Mirrors the GenericDiameterQuad branch of CalcRadius. Here frameheight holds windowset.Width
    ''' and Center holds the rise. The formula reads the first three Dimensions entries by position,
    ''' so it depends on their order: position 0 acts as width, position 1 as height, and position 2
    ''' as the amount subtracted from the height.
    ''' </summary>
    Private Function CalcMinRad(ByVal windowset As AWindowset) As Single
        Dim minRad As Single
        Dim frameheight As Single
        Dim Center As Single

        frameheight = windowset.Width
        Center = windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value

        If (frameheight / 2) <= Center Then
            minRad = ((Math.Sqrt((Math.Pow((windowset.Dimensions.Item(0).Value / 2), 2) + Math.Pow((windowset.Dimensions.Item(1).Value - windowset.Dimensions.Item(2).Value), 2))) / 2) / Math.Cos(Math.Atan((windowset.Dimensions.Item(1).Value - windowset.Dimensions.Item(2).Value) / (windowset.Dimensions.Item(0).Value / 2))))
        Else
            minRad = (frameheight * 3) / 4
        End If

        Return minRad
    End Function
    ''' <summary>
    ''' Returns a stock radius for the windowset width. "Quarter" doubles the width before the table
    ''' lookup, and any other ShapePortion uses it as is. CSGetRadiusfromWidth is tried first: a
    ''' nonzero result is returned unchanged and locks Overall Frame Radius, and only a 0 falls back
    ''' to the table.
    ''' </summary>
    Public Function GetRadiusfromWidth(ByVal windowset As AWindowset, ByVal ShapePortion As String) As Single
        Dim Radius As Single = 0
        Dim testWidth As Single
        Select Case ShapePortion
            Case "Quarter"
                testWidth = windowset.Width * 2
            Case Else
                testWidth = windowset.Width
        End Select

        Radius = CSGetRadiusfromWidth(windowset)

        If Radius = 0 Then

            ' Cases are tried in order, so each covers widths from the previous bound up to its
            ' own; the 31.625 bound is inclusive and the others are strict. Example: a Quarter of
            ' width 20 tests 40, which is under 43.3125, giving 42. Width 46 gives 60, and 101 or
            ' more gives 120.
            Select Case testWidth
                Case Is < 25.625
                    Radius = 24
                Case Is <= 31.625
                    Radius = 30
                Case Is < 37.625
                    Radius = 36
                Case Is < 43.3125
                    Radius = 42
                Case Is < 45.3125
                    Radius = 48
                Case Is < 65
                    Radius = 60
                Case Is < 75.3125
                    Radius = 72
                Case Is < 101
                    Radius = 96
                Case Else
                    Radius = 120
            End Select


        Else
            windowset.Dimensions("Overall Frame Radius").Locked = True

        End If
        Return Radius
    End Function

#End Region
#End Region
End Class
