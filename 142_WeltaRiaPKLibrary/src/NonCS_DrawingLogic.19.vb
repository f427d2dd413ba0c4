' Prepares and runs parametric drawings of window units. GetProportionParameters reads glass gaps,
' offsets and sash sizes from the DrawingInformation parameter list and from the window, then
' writes proportion and glass-offset entries back into that same list.
' Set3DDrawingParameterDefaults adds fixed depth values in inches or millimetres. SetParameters
' copies every entry of that list into a Parametric object, so entries must be in the list before
' it runs to reach the drawing. ExecuteDrawing then hands the Parametric the unit's glass list,
' places the drawn layers on the window's oPC and gathers the glass into the final list.
Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Picks a formula by DrawingInfo.ProductType and adds proportion entries plus per-side glass
    ''' offsets to DrawingInfo.Parameters; types matching no case get nothing added. In most
    ''' branches a glass gap is read directly or summed from two offsets, and each side offset
    ''' written back is half that gap. The proportion comes from the window's sash attributes when
    ''' both lookups are usable, and otherwise from the "Custom Sash Split" dimension scaled over
    ''' the space left after offsets and gaps.
    ''' </summary>
    Public Overridable Sub GetProportionParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Dim dGlassGap As Single
        Dim dProportionY As Single
        Dim dX As Single
        Dim dY As Single
        Dim dHeight As Single
        Dim dGlassHeightOrWidth As Single
        Dim dShape As Single
        Dim dSash As Single
        Dim dProportion As Single
        Dim sGlassAttrName As String
        Dim sFrameAttrName As String
        Select Case DrawingInfo.ProductType
            Case ProductTypes.Circle, ProductTypes.SemiCircleThird, ProductTypes.SemiCircleQuarter, ProductTypes.HalfRoundTriangle
                'Get the glass gap dimension
                If DrawingInfo.Parameters.Contains("Distance Between Glass") Then
                    ' Direct gap first; the two-offset sum is only a fallback, and if neither key
                    ' exists dGlassGap stays at its initial 0, so both offsets written later
                    ' become 0.
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Glass", -1)
                ElseIf DrawingInfo.Parameters.Contains("Upper Glass Sill Offset") And DrawingInfo.Parameters.Contains("Lower Glass Head Offset") Then
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Upper Glass Sill Offset", -1) + DrawingInfo.Parameters.GetFloatValue("Lower Glass Head Offset", -1)
                End If

                'Get the window height and shape
                dHeight = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Bottom Sash Operating", "Bottom Glass Height", -1)
                ' dHeight and dSash are paired; a negative result from either call (the calls pass
                ' -1 as their last argument) switches the proportion to the ratio-based formula
                ' below.
                dSash = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Bottom Sash Operating", "Bottom Frame Height", -1)
                ' dY is the bottom offset and dProportionY the top offset; both are subtracted
                ' from the window height in the fallback formula.
                dY = DrawingInfo.Parameters.GetFloatValue("Lower Glass Sill Offset", -1)
                'Glass Head Offset
                If Not DrawingInfo.Parameters("Upper Glass Head Offset") Is Nothing Then
                    dProportionY = DrawingInfo.Parameters.GetFloatValue("Upper Glass Head Offset", -1)
                End If
                'This section handles a case when the Upper and Lower Glass Offset
                'values have different names from the ones used above.
                If DrawingInfo.Parameters.Contains("Glass Lower Sill Offset") Then
                    ' Runs after the first reads, so when the alternate key names are present
                    ' their values replace the ones read above.
                    dY = DrawingInfo.Parameters.GetFloatValue("Glass Lower Sill Offset", -1)
                End If
                'Glass Head Offset
                If Not DrawingInfo.Parameters("Glass Upper Head Offset") Is Nothing Then
                    dProportionY = DrawingInfo.Parameters.GetFloatValue("Glass Upper Head Offset", -1)
                End If
                ' Split position measured along the window height; used as a ratio of
                ' window.Height in the fallback and as a base length in the attribute path.
                dShape = window.Dimensions.GetDimensionValue("Custom Sash Split")

                ' Uses Or, so one negative lookup is enough to take the ratio path even if the
                ' other is valid.
                If dHeight < 0 Or dSash < 0 Then
                    Dim dRatioY As Single
                    Dim dAvailable As Single
                    Dim dTop As Single
                    ' Example: Height 60, split 30, dY 1, dProportionY 1, gap 2 gives ratio 0.5,
                    ' available 60-1-1-2 = 56 and dTop 28; a trapezoid then gets 28+1+1 = 30, any
                    ' other shape 28.
                    dRatioY = dShape / window.Height
                    dAvailable = window.Height - dY - dProportionY - dGlassGap
                    dTop = dAvailable * dRatioY

                    Select Case window.Shape
                        Case WindowTypes.Trapezoid
                            ' The trapezoid proportion adds half the gap and the bottom offset
                            ' back onto the scaled glass length.
                            dProportion = dTop + (dGlassGap / 2) + dY
                        Case Else
                            dProportion = dTop
                    End Select
                Else
                    'Get the Proportion - the distance from the glass to the bottom of the rail
                    Select Case window.Shape
                        Case WindowTypes.Trapezoid
                            ' Trapezoid adds half the gap plus the bottom offset to the attribute
                            ' difference; other shapes use the bare difference. Either way the
                            ' result is added to the split below.
                            dGlassHeightOrWidth = dHeight - dSash + (dGlassGap / 2) + dY
                        Case Else
                            dGlassHeightOrWidth = dHeight - dSash
                    End Select
                    dProportion = dShape + dGlassHeightOrWidth
                End If
                ' Adjusts dGlassHeightOrWidth after dProportion has already been computed from it,
                ' so this line does not change the stored Proportion.
                If DrawingInfo.Parameters.Contains("Glass Lower Sill Offset") Then
                    dGlassHeightOrWidth -= DrawingInfo.Parameters.GetFloatValue("Glass Lower Sill Offset", -1)
                End If

                'Add Proportion Parameter - Side with the IG
                DrawingInfo.Parameters.Add("Proportion", dProportion)
                Select Case window.Shape
                    Case WindowTypes.Trapezoid
                        ' Enum names are turned into display text by replacing underscores with
                        ' spaces.
                        DrawingInfo.Parameters.Add("Proportion Type", Replace(DrawingProportionTypes.Custom.ToString, "_", " "))
                    Case Else
                        DrawingInfo.Parameters.Add("Proportion Type", "Bottom Glass Height")
                End Select

                'Add Glass Offset Parameters
                If DrawingInfo.Parameters.Contains("Upper Glass Sill Offset") Then
                    ' Writes half the gap under whichever name the list already uses, adding the
                    ' standard name only when neither exists, so the gap is split evenly between
                    ' the upper and lower glass.
                    DrawingInfo.Parameters.SetValue("Upper Glass Sill Offset", dGlassGap / 2)
                ElseIf DrawingInfo.Parameters.Contains("Glass Upper Sill Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Upper Sill Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Upper Glass Sill Offset", dGlassGap / 2)
                End If

                If DrawingInfo.Parameters.Contains("Lower Glass Head Offset") Then
                    DrawingInfo.Parameters.SetValue("Lower Glass Head Offset", dGlassGap / 2)
                ElseIf DrawingInfo.Parameters.Contains("Glass Lower Head Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Lower Head Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Lower Glass Head Offset", dGlassGap / 2)
                End If

            Case ProductTypes.DoubleHungSimulated, ProductTypes.AwningSimulated, _
            ProductTypes.Casement_French, ProductTypes.Casement_French_Prairie, _
            ProductTypes.Casement_Simulated, ProductTypes.Casement_CottageCasement, _
            ProductTypes.Casement_FullView, ProductTypes.Casement_TriComboLeft, _
            ProductTypes.Casement_TriComboLeft_Prairie, ProductTypes.CasementLite_Traditional, _
            ProductTypes.CasementLite_CurvedTop, ProductTypes.GliderLite_DoubleWideRectangle, _
            ProductTypes.Window3D_SidelightFull, ProductTypes.CasementHorizontalLite, _
            ProductTypes.Window3D_CasementFull
                ' Split position across the width; the interlock lies here.
                Dim dSashSplit As Single

                'Get the glass gap dimension
                If DrawingInfo.Parameters.Contains("Distance Between Glass") Then
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Glass", -1)
                ElseIf DrawingInfo.Parameters.Contains("Glass Operating Interlock Offset from Glass") And DrawingInfo.Parameters.Contains("Glass Fixed Interlock Offset from Glass") Then
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Glass Operating Interlock Offset from Glass", -1) + DrawingInfo.Parameters.GetFloatValue("Glass Fixed Interlock Offset from Glass", -1)
                End If

                'Get the sash split
                Select Case window.ProductType
                    ' These product types carry an explicit split dimension (checked against
                    ' window.ProductType, not DrawingInfo.ProductType); all others assume a
                    ' centred interlock at half the width.
                    Case ProductTypes.CasementLite_CurvedTop, ProductTypes.Casement_TriComboLeft, ProductTypes.Window3D_SidelightFull
                        dSashSplit = window.Dimensions.GetDimensionValue("Custom Sash Split")
                    Case Else
                        dSashSplit = window.Width / 2
                End Select

                sGlassAttrName = String.Empty
                sFrameAttrName = String.Empty

                'Set the attribute names
                If DrawingInfo.Parameters.Contains("Operation") Then
                    ' sGlassAttrName comes from the "Operation" parameter and sFrameAttrName from
                    ' DrawingInfo.Operation; both start empty so the StartsWith and EndsWith tests
                    ' below never see Nothing.
                    sGlassAttrName = DrawingInfo.Parameters("Operation").StringValue
                End If

                If DrawingInfo.Operation IsNot Nothing Then sFrameAttrName = DrawingInfo.Operation

                ' The left sash counts as operating when one operation string starts with X and
                ' the other does not start with O. For example, glass "XO" with an empty frame
                ' operation selects the operating attributes and offset, while "OX" selects the
                ' fixed ones.
                If (sGlassAttrName.StartsWith("X") AndAlso (Not sFrameAttrName.StartsWith("O"))) OrElse (sFrameAttrName.StartsWith("X") AndAlso (Not sGlassAttrName.StartsWith("O"))) Then
                    dHeight = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Left Sash Operating", "Left Glass Width", -1)
                    dSash = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Left Sash Operating", "Left Frame Width", -1)
                    ' dX is the left-side glass offset and is folded into the proportion in both
                    ' formulas below.
                    dX = DrawingInfo.Parameters.GetFloatValue("Glass Operating Side Offset", -1)
                Else
                    dHeight = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Left Sash Fixed", "Left Glass Width", -1)
                    dSash = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Left Sash Fixed", "Left Frame Width", -1)
                    dX = DrawingInfo.Parameters.GetFloatValue("Glass Fixed Side Offset", -1)
                End If

                If dHeight < 0 Or dSash < 0 Then
                    Dim dRatioY As Single
                    Dim dAvailable As Single
                    Dim dTop As Single
                    Dim dOffset As Single
                    ' Same test on the last letter picks the right-side offset, so "XO" gives the
                    ' operating offset on the left and the fixed offset on the right.
                    If (sGlassAttrName.EndsWith("X") AndAlso (Not sFrameAttrName.EndsWith("O"))) OrElse (sFrameAttrName.EndsWith("X") AndAlso (Not sGlassAttrName.EndsWith("O"))) Then
                        dOffset = DrawingInfo.Parameters.GetFloatValue("Glass Operating Side Offset", -1)
                    Else
                        dOffset = DrawingInfo.Parameters.GetFloatValue("Glass Fixed Side Offset", -1)
                    End If
                    ' Example: Width 36, split 18, dX 1, dOffset 1, gap 2 gives ratio 0.5,
                    ' available 36-1-1-2 = 32, dTop 16 and proportion 16+1+1 = 18.
                    dRatioY = dSashSplit / window.Width
                    dAvailable = window.Width - dX - dOffset - dGlassGap
                    dTop = dAvailable * dRatioY
                    dProportion = dTop + (dGlassGap / 2) + dX
                Else
                    'Get the Proportion - the distance from the interlock edge to the spacer
                    dGlassHeightOrWidth = dHeight - dSash + (dGlassGap / 2) + dX
                    ' Attribute path: glass width minus frame width, plus half the gap and the
                    ' left offset, shifted by the split. For example, 20-22+1+1 = 0, so a split of
                    ' 18 gives 18.
                    dProportion = dSashSplit + dGlassHeightOrWidth
                End If

                'Add Proportion Parameter - Side with the IG
                DrawingInfo.Parameters.Add("Proportion", dProportion)
                ' Both interlock offsets take half the gap, matching the half-gap term added to
                ' the proportion above.
                DrawingInfo.Parameters.Add("Proportion Type", Replace(DrawingProportionTypes.Non_Divided_Glass_Width.ToString, "_", " "))

                'Add Operable and Fixed Glass Offset Parameters
                If DrawingInfo.Parameters.Contains("Glass Operating Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Operating Interlock Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Operating Interlock Offset", dGlassGap / 2)
                End If

                If DrawingInfo.Parameters.Contains("Glass Fixed Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Fixed Interlock Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Fixed Interlock Offset", dGlassGap / 2)
                End If

            Case ProductTypes.Triple, ProductTypes.Triple_Prairie_Horiz, ProductTypes.Triple_Patio_Double_Operating, ProductTypes.WindowQuad, ProductTypes.BayOrBow, ProductTypes.BayOrBow_Pentagon, ProductTypes.Triple_Prairie_Vert

                Dim dLeftGlassHeight_or_Width As Single
                Dim dCenterLeftGlassHeight_or_Width As Single
                Dim dLeftSashHeight_or_Width As Single
                Dim dCenterLeftSashHeight_or_Width As Single
                ' Starts at -1 but is overwritten straight away; a missing or non-positive split
                ' falls back to a third of the width.
                Dim dLeftSashSplit As Single = -1
                Dim dCenterRightGlassHeight_or_Width As Single
                Dim dRightSashHeight_or_Width As Single
                Dim dCenterRightSashHeight_or_Width As Single

                dLeftSashSplit = window.Dimensions.GetDimensionValue("Custom Sash Split")
                If dLeftSashSplit <= 0 Then dLeftSashSplit = window.Width / 3

                ' These four lookups index the list directly and read FloatValue, so all four
                ' names are expected to exist for these product types.
                dLeftSashHeight_or_Width = DrawingInfo.Parameters("Glass Left Side Offset").FloatValue
                dRightSashHeight_or_Width = DrawingInfo.Parameters("Glass Right Side Offset").FloatValue
                dCenterLeftSashHeight_or_Width = DrawingInfo.Parameters("Distance Between Left Glass").FloatValue
                dCenterRightSashHeight_or_Width = DrawingInfo.Parameters("Distance Between Right Glass").FloatValue

                ' Width left for glass after both side offsets and both centre gaps. Example:
                ' Width 90, default split 30, side offsets 1 and 1, centre gaps 2 and 2 give 84
                ' and ratio 1/3, so the left glass is 28.
                Dim dAvailableIG As Single = window.Width - dLeftSashHeight_or_Width - dRightSashHeight_or_Width - dCenterLeftSashHeight_or_Width - dCenterRightSashHeight_or_Width
                Dim dRatio As Single = dLeftSashSplit / window.Width
                dLeftGlassHeight_or_Width = dAvailableIG * dRatio
                ' Left proportion is left glass plus left offset plus half the left gap, 28+1+1 =
                ' 30 in the example. The right proportion reuses the left glass length with the
                ' right-side values, 28+1+1 = 30.
                dCenterLeftGlassHeight_or_Width = dLeftGlassHeight_or_Width + dLeftSashHeight_or_Width + (dCenterLeftSashHeight_or_Width / 2)
                dCenterRightGlassHeight_or_Width = dLeftGlassHeight_or_Width + dRightSashHeight_or_Width + (dCenterRightSashHeight_or_Width / 2)

                dHeight = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Left Sash", "Left Glass Width", -1)
                dSash = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Left Sash", "Left Frame Width", -1)

                ' Unlike the other branches this needs both lookups strictly positive, and then
                ' overrides the ratio results with split plus attribute difference plus half gap
                ' plus side offset.
                If dHeight > 0 AndAlso dSash > 0 Then
                    dGlassHeightOrWidth = dHeight - dSash + (dCenterLeftSashHeight_or_Width / 2) + dLeftSashHeight_or_Width
                    dCenterLeftGlassHeight_or_Width = dLeftSashSplit + dGlassHeightOrWidth
                    dGlassHeightOrWidth = dHeight - dSash + (dCenterRightSashHeight_or_Width / 2) + dRightSashHeight_or_Width
                    dCenterRightGlassHeight_or_Width = dLeftSashSplit + dGlassHeightOrWidth
                End If

                ' The left and right proportions are written separately; no single Proportion
                ' entry is added here.
                DrawingInfo.Parameters.Add("Proportion Type", Replace(DrawingProportionTypes.Left_and_Right_Proportion_Settable.ToString, "_", " "))
                DrawingInfo.Parameters.Add("Left Proportion", dCenterLeftGlassHeight_or_Width)
                DrawingInfo.Parameters.Add("Right Proportion", dCenterRightGlassHeight_or_Width)

                If DrawingInfo.Parameters.Contains("Glass Left Interlock Offset") Then
                    ' The outer and centre interlocks on each side share half of that side's gap.
                    DrawingInfo.Parameters.SetValue("Glass Left Interlock Offset", dCenterLeftSashHeight_or_Width / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Left Interlock Offset", dCenterLeftSashHeight_or_Width / 2)
                End If
                If DrawingInfo.Parameters.Contains("Glass Center Left Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Center Left Interlock Offset", dCenterLeftSashHeight_or_Width / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Center Left Interlock Offset", dCenterLeftSashHeight_or_Width / 2)
                End If
                If DrawingInfo.Parameters.Contains("Glass Right Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Right Interlock Offset", dCenterRightSashHeight_or_Width / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Right Interlock Offset", dCenterRightSashHeight_or_Width / 2)
                End If
                If DrawingInfo.Parameters.Contains("Glass Center Right Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Center Right Interlock Offset", dCenterRightSashHeight_or_Width / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Center Right Interlock Offset", dCenterRightSashHeight_or_Width / 2)
                End If

            Case ProductTypes.Triple3Ops, ProductTypes.QuadSomeOps, ProductTypes.QuadSomeOps_Prairie, ProductTypes.WindowPentaPrairie, _
            ProductTypes.Quad, ProductTypes.Quad_Prairie_Horiz, ProductTypes.Quad_Patio_Double_Operating, ProductTypes.WindowPenta, _
            ProductTypes.BayOrBow_Quad, ProductTypes.BayOrBow_Hexagon, ProductTypes.Quad_Prairie_Vert, ProductTypes.Window3D_Quad
                'Get the glass gap dimension
                If DrawingInfo.Parameters.Contains("Distance Between Glass") Then
                    ' This first gap covers the left pair of interlocks only.
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Glass", -1)
                ElseIf DrawingInfo.Parameters.Contains("Glass Operating Interlock Offset from Glass") And DrawingInfo.Parameters.Contains("Glass Fixed Interlock Offset from Glass") Then
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Glass Operating Interlock Offset from Glass", -1) + DrawingInfo.Parameters.GetFloatValue("Glass Fixed Interlock Offset from Glass", -1)
                End If

                ' Fixed at a quarter of the width, e.g. 120 gives 30, whatever the gaps or offsets
                ' are.
                DrawingInfo.Parameters.Add("Left Proportion", window.Width / 4)

                If DrawingInfo.Parameters.Contains("Glass Left Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Left Interlock Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Left Interlock Offset", dGlassGap / 2)
                End If

                If DrawingInfo.Parameters.Contains("Glass Center Left Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Center Left Interlock Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Center Left Interlock Offset", dGlassGap / 2)
                End If

                '********************************************************************
                'Get the glass gap dimension
                If DrawingInfo.Parameters.Contains("Distance Between Right Glass") Then
                    ' Recomputes the gap for the right pair; if neither right-side key exists,
                    ' dGlassGap keeps the left-side value from above.
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Right Glass", -1)
                ElseIf DrawingInfo.Parameters.Contains("Glass Right Interlock Offset from Glass") And DrawingInfo.Parameters.Contains("Glass Center Right Interlock Offset from Glass") Then
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Glass Right Interlock Offset from Glass", -1) + DrawingInfo.Parameters.GetFloatValue("Glass Center Right Interlock Offset from Glass", -1)
                End If

                DrawingInfo.Parameters.Add("Right Proportion", window.Width / 4)

                If DrawingInfo.Parameters.Contains("Glass Right Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Right Interlock Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Right Interlock Offset", dGlassGap / 2)
                End If

                If DrawingInfo.Parameters.Contains("Glass Center Right Interlock Offset") Then
                    DrawingInfo.Parameters.SetValue("Glass Center Right Interlock Offset", dGlassGap / 2)
                Else
                    DrawingInfo.Parameters.Add("Glass Center Right Interlock Offset", dGlassGap / 2)
                End If

            Case ProductTypes.TripleDoubleHung
                Dim dCenterGlassGap As Single
                Dim dProportionX As Single
                Dim dTop As Single
                Dim dBottom As Single

                'Get the glass gap dimension
                If DrawingInfo.Parameters.Contains("Distance Between Upper Center Glass") Then
                    ' Two gaps are read here: dGlassGap between upper and centre glass, and
                    ' dCenterGlassGap between centre and lower glass. Each defaults to 0 when
                    ' neither of its key sets is found.
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Upper Center Glass", -1)
                ElseIf DrawingInfo.Parameters.Contains("Upper Glass Sill Offset") And DrawingInfo.Parameters.Contains("Center Glass Head Offset") Then
                    dGlassGap = DrawingInfo.Parameters.GetFloatValue("Upper Glass Sill Offset", -1) + DrawingInfo.Parameters.GetFloatValue("Center Glass Head Offset", -1)
                End If

                If DrawingInfo.Parameters.Contains("Distance Between Center Lower Glass") Then
                    dCenterGlassGap = DrawingInfo.Parameters.GetFloatValue("Distance Between Center Lower Glass", -1)
                ElseIf DrawingInfo.Parameters.Contains("Center Glass Sill Offset") And DrawingInfo.Parameters.Contains("Lower Glass Head Offset") Then
                    dCenterGlassGap = DrawingInfo.Parameters.GetFloatValue("Center Glass Sill Offset", -1) + DrawingInfo.Parameters.GetFloatValue("Lower Glass Head Offset", -1)
                End If


                'Get the Height of the IG
                dHeight = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Bottom Sash Operating", "Bottom Glass Height", -1)
                dSash = SharedLibrary.GetAttrFloatValue(window, AttributeTypes.Dimension, window.ShortDescription, "Bottom Sash Operating", "Bottom Frame Height", -1)

                'Get the Proportion - the distance from the interlock edge to the spacer
                dShape = window.Dimensions.GetDimensionValue("Custom Sash Split")

                ' The head offset and the sill offset are both subtracted from the height in the
                ' fallback formula.
                dProportionX = DrawingInfo.Parameters.GetFloatValue("Glass Upper Head Offset", -1)
                dProportionY = DrawingInfo.Parameters.GetFloatValue("Glass Lower Sill Offset", -1)

                If dHeight < 0 Or dSash < 0 Then
                    Dim dRatioY As Single
                    Dim dAvailable As Single
                    dRatioY = dShape / window.Height
                    ' Example: Height 90, split 60, gaps 2 and 2, offsets 1 and 1 give ratio 2/3
                    ' and available 84.
                    dAvailable = window.Height - dCenterGlassGap - dGlassGap - dProportionX - dProportionY

                    ' With ratio at least 0.5, the example gives dTop 84*2/3 = 56 and dBottom
                    ' 84*(1/3)/2 = 14. Below 0.5, e.g. split 30, both become 84/3 = 28.
                    If dRatioY >= 0.5 Then
                        dBottom = (dAvailable) * (1 - dRatioY) / 2
                        dTop = (dAvailable) * dRatioY
                    Else
                        dTop = dAvailable * dRatioY
                        dBottom = dTop
                    End If
                Else
                    ' Both values come out the same here: split plus glass height minus frame
                    ' height.
                    dGlassHeightOrWidth = dHeight - dSash
                    dTop = dShape + dGlassHeightOrWidth
                    dGlassHeightOrWidth = dHeight - dSash
                    dBottom = dShape + dGlassHeightOrWidth
                End If

                ' dTop is stored as Bottom Proportion and dBottom as Center Proportion.
                DrawingInfo.Parameters.Add("Bottom Proportion", dTop)
                DrawingInfo.Parameters.Add("Center Proportion", dBottom)

                'Add Proportion Parameter - Side with the IG
                DrawingInfo.Parameters.Add("Proportion Type", Replace(DrawingProportionTypes.Custom.ToString, "_", " "))

                'Add Glass Offset Parameters
                DrawingInfo.Parameters.AddOrSetValue("Glass Upper Sill Offset", dGlassGap / 2)
                ' AddOrSetValue writes each half gap under a single name, whether or not the entry
                ' already exists.
                DrawingInfo.Parameters.AddOrSetValue("Glass Center Head Offset", dGlassGap / 2)
                DrawingInfo.Parameters.AddOrSetValue("Glass Center Sill Offset", dCenterGlassGap / 2)
                DrawingInfo.Parameters.AddOrSetValue("Glass Lower Head Offset", dCenterGlassGap / 2)

            Case ProductTypes.TripleCottage
                Dim leftPanelWidth As Dimension = window.Dimensions("Left Panel Width")
                ' Only a present, positive Left Panel Width sets the proportion; otherwise this
                ' type gets no proportion entries.
                If leftPanelWidth IsNot Nothing AndAlso leftPanelWidth.Value > 0 Then
                    DrawingInfo.Parameters.AddOrSetValue("Proportion Type", "Left Frame Proportion")
                    DrawingInfo.Parameters.AddOrSetValue("Proportion", leftPanelWidth.Value)
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Adds fixed depth defaults chosen by DrawingInfo.ParametricName; names not listed add
    ''' nothing.
    ''' </summary>
    Private Sub Set3DDrawingParameterDefaults(ByVal DrawingInfo As DrawingInformation)
        Dim conversionFactor As Single = 1
        If DataAccess.UserMeasurementType = CommonLibrary.ManufacturerMeasurementTypes.Metric Then
            ' 25.4 converts the inch defaults to millimetres, so a Frame Depth of 4.5 becomes
            ' 114.3 when the user works in metric.
            conversionFactor = 25.4F
        End If

        Select Case DrawingInfo.ParametricName

            Case "Rectangle", "RightTriangle", "HalfRound", "Eyebrow", "Octagon"
                DrawingInfo.Parameters.Add("Frame Depth", 4.5F * conversionFactor)
                DrawingInfo.Parameters.Add("Sash Depth", 1.25F * conversionFactor)
                DrawingInfo.Parameters.Add("Sash Depth Offset", 0.75F * conversionFactor)
            Case "Slider"
                'This case will set parameters for all simple window units
                DrawingInfo.Parameters.Add("Frame Depth", 4.5F * conversionFactor)
                DrawingInfo.Parameters.Add("Sash Depth", 1.25F * conversionFactor)
                ' Sliders and door units get separate offsets per sash, 2.0 for operating or outer
                ' sashes and 0.75 for fixed or centre ones, instead of one shared Sash Depth
                ' Offset.
                DrawingInfo.Parameters.Add("Operating Sash Depth Offset", 2.0F * conversionFactor)
                DrawingInfo.Parameters.Add("Fixed Sash Depth Offset", 0.75F * conversionFactor)

            Case "TripleSlider"
                'This case will set parameters for all simple window units
                DrawingInfo.Parameters.Add("Frame Depth", 4.5F * conversionFactor)
                DrawingInfo.Parameters.Add("Sash Depth", 1.25F * conversionFactor)
                DrawingInfo.Parameters.Add("Left Sash Depth Offset", 2.0F * conversionFactor)
                DrawingInfo.Parameters.Add("Center Sash Depth Offset", 0.75F * conversionFactor)
                DrawingInfo.Parameters.Add("Right Sash Depth Offset", 2.0F * conversionFactor)

            Case "QuadDoor"
                'This case will set parameters for all simple window units
                DrawingInfo.Parameters.Add("Frame Depth", 4.5F * conversionFactor)
                DrawingInfo.Parameters.Add("Sash Depth", 1.25F * conversionFactor)
                DrawingInfo.Parameters.Add("Left Sash Depth Offset", 2.0F * conversionFactor)
                DrawingInfo.Parameters.Add("Left Center Sash Depth Offset", 0.75F * conversionFactor)
                DrawingInfo.Parameters.Add("Right Center Sash Depth Offset", 0.75F * conversionFactor)
                DrawingInfo.Parameters.Add("Right Sash Depth Offset", 2.0F * conversionFactor)

            Case "DoubleHung"
                'This case will set parameters for all simple window units
                DrawingInfo.Parameters.Add("Frame Depth", 4.5F * conversionFactor)
                DrawingInfo.Parameters.Add("Sash Depth", 1.25F * conversionFactor)
                DrawingInfo.Parameters.Add("Upper Sash Depth Offset", 0.75F * conversionFactor)
                DrawingInfo.Parameters.Add("Lower Sash Depth Offset", 2.0F * conversionFactor)

        End Select

    End Sub

    Private Function DrawSashLinesForUnit(ByVal window As AWindow, ByVal parameters As ParametricItemList, ByVal parameter As String) As Boolean
        Dim result As Boolean = False

        Return result
    End Function

    ''' <summary>
    ''' True only when all four offsets are strictly positive; any zero or negative value returns
    ''' False.
    ''' </summary>
    Private Function HasSashOffsetValues(ByVal left As Single, ByVal right As Single, ByVal head As Single, ByVal sill As Single) As Boolean
        If left > 0 AndAlso right > 0 AndAlso head > 0 AndAlso sill > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True if any index has all four offsets positive. The loop follows left's length and indexes
    ''' the other arrays at the same positions, so they need at least as many elements.
    ''' </summary>
    Private Function HasSashOffsetValues(ByVal left As Single(), ByVal right As Single(), ByVal head As Single(), ByVal sill As Single()) As Boolean
        For i As Integer = 0 To left.Length - 1
            If HasSashOffsetValues(left(i), right(i), head(i), sill(i)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns False only when the frame texture and both of its sizes are present; any one of them
    ''' missing returns True.
    ''' </summary>
    Private Function IsMissingRequired3DParameters(ByVal parameters As ParametricItemList) As Boolean
        If parameters("Frame Texture") IsNot Nothing AndAlso parameters("Frame Texture Height") IsNot Nothing AndAlso parameters("Frame Texture Width") IsNot Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the frame texture without null checks, so the three frame entries must exist, which is
    ''' the set IsMissingRequired3DParameters tests. Sill and sash each fall back to the frame
    ''' texture and sizes unless all three of their own entries are present.
    ''' </summary>
    Private Sub GetFrameSashTextures(ByVal parameters As ParametricItemList, ByRef frameBrush As String, ByRef frameTextureWidth As Single, ByRef frameTextureHeight As Single, _
                                       ByRef sillBrush As String, ByRef sillTextureWidth As Single, ByRef sillTextureHeight As Single, _
                                       ByRef sashBrush As String, ByRef sashTextureWidth As Single, ByRef sashTextureHeight As Single)
        frameBrush = parameters("Frame Texture").sB
        frameTextureHeight = parameters("Frame Texture Height").f
        frameTextureWidth = parameters("Frame Texture Width").f

        If parameters("Frame Sill Texture") IsNot Nothing AndAlso parameters("Frame Sill Texture Height") IsNot Nothing AndAlso parameters("Frame Sill Texture Width") IsNot Nothing Then
            sillBrush = parameters("Frame Sill Texture").sB
            sillTextureHeight = parameters("Frame Sill Texture Height").f
            sillTextureWidth = parameters("Frame Sill Texture Width").f
        Else
            sillBrush = frameBrush
            sillTextureHeight = frameTextureHeight
            sillTextureWidth = frameTextureWidth
        End If

        If parameters("Sash Texture") IsNot Nothing AndAlso parameters("Sash Texture Height") IsNot Nothing AndAlso parameters("Sash Texture Width") IsNot Nothing Then
            sashBrush = parameters("Sash Texture").sB
            sashTextureHeight = parameters("Sash Texture Height").f
            sashTextureWidth = parameters("Sash Texture Width").f
        Else
            sashBrush = frameBrush
            sashTextureHeight = frameTextureHeight
            sashTextureWidth = frameTextureWidth
        End If
    End Sub

    ''' <summary>
    ''' Copies every entry of DrawingInfo.Parameters into oParametric, passing FloatValue for
    ''' float-typed entries and StringValue for every other type.
    ''' </summary>
    Private Sub SetParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation, ByVal oParametric As Parametric)
        Dim oParameter As ParametricParameter
        For Each oParameter In DrawingInfo.Parameters
            If oParameter.ValueType = ParametricParameter.ValueTypes.Float Then
                oParametric.AddParameter(oParameter.Name, oParameter.FloatValue)
            Else
                oParametric.AddParameter(oParameter.Name, oParameter.StringValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing when oParametric is Nothing. The glass list must be assigned before
    ''' DrawMeLayers, and oParametric.glass is read back afterwards, so FinalGlassList receives the
    ''' list as it stands once drawing is done.
    ''' </summary>
    Private Sub ExecuteDrawing(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation, ByVal oParametric As Parametric)
        Dim dummy As Object
        Dim MeasureLayers As ArrayList
        Dim MeasureLayersHidden As ArrayList

        If Not IsNothing(oParametric) Then
            MeasureLayersHidden = New ArrayList
            oParametric.glass = DrawingInfo.CurrentUnitGlassList
            ' DrawMeLayers fills MeasureLayersHidden and returns the visible layers. The visible
            ' ones go to the window's oPC through AddPrime and the hidden ones through AddLayer.
            MeasureLayers = oParametric.DrawMeLayers(MeasureLayersHidden)
            DrawingInfo.FinalGlassList.AddRange(oParametric.glass)

            For Each dummy In MeasureLayers
                window.oPC.AddPrime(dummy)
            Next

            For Each dummy In MeasureLayersHidden
                window.oPC.AddLayer(dummy)
            Next
        End If
    End Sub

End Class
