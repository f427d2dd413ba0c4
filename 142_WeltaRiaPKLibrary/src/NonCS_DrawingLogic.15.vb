' Fills a drawing's Parameters collection with the glass offset values needed to place each pane.
' A MultiPanelDoor drawing goes to its own helper. For any other drawing, the ProductType picks
' which parameter names are added and which OffsetLocations feed them, and every value comes from
' GetGlassOffsetValue. Some branches also branch on Operation, CurrentUnitProcessing or
' ParametricName, and halve values that two neighbouring panes share. Product types not listed
' fall back to GetDefaultGlassOffsetParameters, so DrawingInfo must already carry its ProductType,
' ParametricName, Operation and CurrentUnitProcessing when this runs.
Partial Public Class NonCS_DrawingLogic : Inherits VSAPKLibrary

#Region " Glass Offset Functions "
    ''' <summary>
    ''' Sets up the glass offset parameters for each product.
    ''' </summary>
    ''' <param name="window">Window object.</param>
    ''' <param name="DrawingInfo">The DrawingInfo object.</param>
    ''' <remarks></remarks>
    Public Overridable Sub GetGlassOffsetParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)

        ' Set to Nothing on every call and then passed unchanged to every offset lookup and helper
        ' in this method, including the multi-panel and default helpers. This method never reads
        ' it itself.
        Dim ptDrawingOffsetList As DrawingOffsetList = Nothing

        ' The parametric name is tested before the product type. A MultiPanelDoor drawing
        ' therefore gets its offsets only from the multi-panel helper, whatever its ProductType,
        ' and none of the product branches below adds anything for it.
        If DrawingInfo.ParametricName = "MultiPanelDoor" Then
            GetMultiPanelGlassOffsetParameters(window, DrawingInfo, ptDrawingOffsetList)
            Exit Sub
        End If

        ' Each branch chooses the parameter names and the OffsetLocations behind them. One
        ' location often fills several names. Values for a member shared by two panes (interlock,
        ' astragal, meeting rail) are often divided by 2 so that each pane takes half.
        Select Case DrawingInfo.ProductType
            Case ProductTypes.Window_FinSeries, ProductTypes.Window_AwningSeries, ProductTypes.Window_FixedSeries, ProductTypes.Window_SlidingSeries
                ' Arched and elliptical shapes use one naming scheme. Every other parametric name
                ' in these four series, Rectangle included, takes the Case Else naming.
                Select Case DrawingInfo.ParametricName
                    Case "DoubleHungEyebrow", "HalfRound", "Eyebrow", "QuarterEyebrow", "QuarterCircle", "GothicEyebrow", "Ellipse", "QuarterEllipse", "OgeeEyebrow"
                        ' The left, right and plain upper side offsets all read TopWidth, so these
                        ' three names carry the same value. The three lower side names below share
                        ' BottomWidth in the same way.
                        DrawingInfo.Parameters.Add("Glass Upper Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Upper Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Upper Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Upper Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopHead, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Upper Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSill, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Lower Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Lower Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Lower Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Lower Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSill, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Glass Lower Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomHead, ptDrawingOffsetList))
                    ' These names put "Upper"/"Lower" before "Glass", unlike the arched case.
                    ' There is no plain side name, no upper sill offset and no lower head offset,
                    ' so a shape template reading those keys finds nothing from this branch.
                    Case Else
                        DrawingInfo.Parameters.Add("Upper Glass Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Upper Glass Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Upper Glass Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopHead, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Lower Glass Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Lower Glass Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomWidth, ptDrawingOffsetList))
                        DrawingInfo.Parameters.Add("Lower Glass Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSill, ptDrawingOffsetList))
                End Select
                ' Added after the inner Select, so both shape cases get the full MiscWidth value
                ' here without halving.
                DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
            ' Operating pane names come from the Op* locations and fixed pane names from the OR*
            ' locations. Distance Between Glass is the full MiscWidth.
            Case ProductTypes.Window_SpacedTiltPastedSeries, ProductTypes.Window_SealedTiltPastedSeries, ProductTypes.Window_VerticalSliderSeries, ProductTypes.Window_CommercialSwingDoorSeries, ProductTypes.Window_CasementSeries, ProductTypes.Window_FrenchCasementDoorSeries, ProductTypes.Window_BayWindow, ProductTypes.Window_Basement, ProductTypes.Window_AwningWindow, ProductTypes.Window_FrenchAwningWindow, ProductTypes.Window_FrenchCasementWindow, ProductTypes.Window_PocketWindow, ProductTypes.Window_KneeWall
                DrawingInfo.Parameters.Add("Glass Operating Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
            ' Only a fixed pane is described: no operating offsets and no Distance Between Glass.
            ' The interlock offset is the full InterlockHeight value, not halved.
            Case ProductTypes.Window_TubularTiltPastedSeries
                DrawingInfo.Parameters.Add("Glass Fixed Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Interlock Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.InterlockHeight, ptDrawingOffsetList))
            Case ProductTypes.Window_SingleHungSeries, ProductTypes.Window_Palladian, ProductTypes.Window_DoubleHungAutoLiftDoor
                ' All eight left and right values are looked up before Operation is examined, so
                ' each lookup runs even when its value is not used. Despite the prefix they are
                ' Single. Between-glass distance comes from BrakeHeight for the left set and
                ' MiscHeight for the right set.
                Dim dblOpLeftWidthOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList)
                Dim dblOpLeftSillOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList)
                Dim dblOpLeftHeadOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList)
                Dim dblDistanceBetweenLeftGlassOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList)
                Dim dblOpRightWidthOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightWidth, ptDrawingOffsetList)
                Dim dblOpRightSillOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightSill, ptDrawingOffsetList)
                Dim dblOpRightHeadOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightHead, ptDrawingOffsetList)
                Dim dblDistanceBetweenRightGlassOffset As Single = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscHeight, ptDrawingOffsetList)
                ' Both flags start False. If Operation matches none of the cases, both slots below
                ' take the right-hand values.
                Dim blXOX As Boolean = False
                Dim blOXO As Boolean = False
                ' blXOX decides whether the left slot takes the left values, and blOXO whether the
                ' right slot takes the left values. XOX gives left/left, "OXO Left" and XOO give
                ' left/right, and "OXO Right" and OOX give right/left. For example, with LeftWidth
                ' 0.5, RightWidth 0.75 and "OXO Right", Glass Left Side Offset is 0.75 and Glass
                ' Right Side Offset is 0.5.
                Select Case DrawingInfo.Operation
                    Case "XOX", "XOX"
                        blXOX = True
                        blOXO = True
                    Case "OXO Left", "OXO Left"
                        blXOX = True
                        blOXO = False
                    Case "OXO Right", "OXO Right"
                        blXOX = False
                        blOXO = True
                    Case "XOO", "XOO"
                        blXOX = True
                        blOXO = False
                    Case "OOX", "OOX"
                        blXOX = False
                        blOXO = True
                End Select
                ' Fills the left slot. The names stay "Left" whichever side's values are used.
                If blXOX = True Then
                    DrawingInfo.Parameters.Add("Glass Left Side Offset", dblOpLeftWidthOffset)
                    DrawingInfo.Parameters.Add("Glass Left Head Offset", dblOpLeftHeadOffset)
                    DrawingInfo.Parameters.Add("Glass Left Sill Offset", dblOpLeftSillOffset)
                    DrawingInfo.Parameters.Add("Distance Between Left Glass", dblDistanceBetweenLeftGlassOffset)
                Else
                    DrawingInfo.Parameters.Add("Glass Left Side Offset", dblOpRightWidthOffset)
                    DrawingInfo.Parameters.Add("Glass Left Head Offset", dblOpRightHeadOffset)
                    DrawingInfo.Parameters.Add("Glass Left Sill Offset", dblOpRightSillOffset)
                    DrawingInfo.Parameters.Add("Distance Between Left Glass", dblDistanceBetweenRightGlassOffset)
                End If
                ' The center pane always reads MidHead and MidSill, whatever the operation. It has
                ' no side offset of its own, since its sides come from the two between-glass
                ' distances.
                DrawingInfo.Parameters.Add("Glass Center Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidSill, ptDrawingOffsetList))
                ' Fills the right slot. The left values are used only when blOXO is set, so a pane
                ' shown as operating takes the other side's set.
                If blOXO = True Then
                    DrawingInfo.Parameters.Add("Glass Right Side Offset", dblOpLeftWidthOffset)
                    DrawingInfo.Parameters.Add("Glass Right Head Offset", dblOpLeftHeadOffset)
                    DrawingInfo.Parameters.Add("Glass Right Sill Offset", dblOpLeftSillOffset)
                    DrawingInfo.Parameters.Add("Distance Between Right Glass", dblDistanceBetweenLeftGlassOffset)
                Else
                    DrawingInfo.Parameters.Add("Glass Right Side Offset", dblOpRightWidthOffset)
                    DrawingInfo.Parameters.Add("Glass Right Head Offset", dblOpRightHeadOffset)
                    DrawingInfo.Parameters.Add("Glass Right Sill Offset", dblOpRightSillOffset)
                    DrawingInfo.Parameters.Add("Distance Between Right Glass", dblDistanceBetweenRightGlassOffset)
                End If
            ' Operating and fixed panes share one meeting member. Its BrakeHeight value is halved
            ' and given to both the operating and fixed interlock names, so with BrakeHeight 1.25
            ' each gets 0.625.
            Case ProductTypes.Window_PatioDoor, ProductTypes.Window_BayDoor, ProductTypes.Window_SWSwingDoors, ProductTypes.Window_VerticalSlider, ProductTypes.Window_CommercialCasement, ProductTypes.Window_CommercialFixedWindows, ProductTypes.Window_TwinAwning, ProductTypes.Window_FrenchCasement, ProductTypes.Window_TwinCasement, ProductTypes.Window_OversizedFixedWindows, ProductTypes.Window_RakedUnit
                DrawingInfo.Parameters.Add("Glass Operating Interlock Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList) / 2)
                DrawingInfo.Parameters.Add("Glass Operating Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSashHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSashSill, ptDrawingOffsetList))
                ' The astragal width is also split in half. Unlike the interlock, it is read from
                ' SCStragalWidth.
                DrawingInfo.Parameters.Add("Glass Operating Astragal Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SCStragalWidth, ptDrawingOffsetList) / 2)
                ' The fixed pane here reads the Left* locations, while the operating pane reads
                ' OpSash* for head and sill. Distance Between Glass below is the full MiscWidth.
                DrawingInfo.Parameters.Add("Glass Fixed Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Interlock Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList) / 2)
                DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
            Case ProductTypes.Window_FrenchSlider, ProductTypes.Window_CruiseLiner, ProductTypes.Window_TrapezoidalFrenchSlider, ProductTypes.Window_TrapezoidalPatioDoor, ProductTypes.Window_BoxBayDoor
                ' All six start at 1. When CurrentUnitProcessing is neither 1 nor 2, both width
                ' offsets stay 1 while head, sill and side are still looked up. For unit 3, for
                ' example, Glass Left Side Offset is 1.
                Dim LeftWidthOffset As Single = 1
                Dim RightWidthOffset As Single = 1
                Dim HeadOffset As Single = 1
                Dim SillOffset As Single = 1
                Dim SideOffset As Single = 1
                Dim InterlockOffset As Single = 1
                ' No operation selects the OR (fixed) head, sill and side locations, and any
                ' operation string selects the Op locations. In both cases the interlock is half
                ' of MiscWidth.
                If DrawingInfo.Operation Is Nothing Or DrawingInfo.Operation = String.Empty Then
                    SideOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORWidth, ptDrawingOffsetList)
                    InterlockOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList) / 2
                    HeadOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORHead, ptDrawingOffsetList)
                    SillOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORSill, ptDrawingOffsetList)
                Else
                    SideOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpWidth, ptDrawingOffsetList)
                    InterlockOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList) / 2
                    HeadOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpHead, ptDrawingOffsetList)
                    SillOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSill, ptDrawingOffsetList)
                End If
                ' Unit 1 puts the frame side on the left and the shared interlock on the right,
                ' and unit 2 mirrors that. For example, with ORWidth 0.4, MiscWidth 1.5 and no
                ' operation, unit 2 gets Left 0.75 and Right 0.4.
                Select Case DrawingInfo.CurrentUnitProcessing
                    Case 1
                        LeftWidthOffset = SideOffset
                        RightWidthOffset = InterlockOffset
                    Case 2
                        LeftWidthOffset = InterlockOffset
                        RightWidthOffset = SideOffset
                End Select
                DrawingInfo.Parameters.Add("Glass Left Side Offset", LeftWidthOffset)
                DrawingInfo.Parameters.Add("Glass Right Side Offset", RightWidthOffset)
                DrawingInfo.Parameters.Add("Glass Head Offset", HeadOffset)
                DrawingInfo.Parameters.Add("Glass Sill Offset", SillOffset)
                ' The extra plain side offset is added only for non-rectangular parametric names.
                ' A Rectangle drawing gets just the left, right, head and sill keys.
                If DrawingInfo.ParametricName <> "Rectangle" Then DrawingInfo.Parameters.Add("Glass Side Offset", SideOffset)
            Case ProductTypes.Window_SWFrenchSliderDoors, ProductTypes.Window_VerticalSliderBox, ProductTypes.Window_PatioDoorBox, ProductTypes.Window_TrapezoidalShapes
                ' Defaults of 1 apply to all five values when CurrentUnitProcessing is not 1, 2 or
                ' 3. In that case no lookup runs at all.
                Dim LeftWidthOffset As Single = 1
                Dim RightWidthOffset As Single = 1
                Dim HeadOffset As Single = 1
                Dim SillOffset As Single = 1
                Dim SideOffset As Single = 1
                ' Up to three units side by side. The joint between units 1 and 2 uses half of
                ' BrakeHeight on both sides, and the joint between units 2 and 3 uses half of
                ' MiscHeight. For example, BrakeHeight 1.0 gives unit 1 a right offset of 0.5 and
                ' unit 2 a left offset of 0.5.
                Select Case DrawingInfo.CurrentUnitProcessing
                    Case 1
                        SideOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList)
                        LeftWidthOffset = SideOffset
                        RightWidthOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList) / 2
                        HeadOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList)
                        SillOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList)
                    Case 2
                        LeftWidthOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList) / 2
                        RightWidthOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscHeight, ptDrawingOffsetList) / 2
                        ' The middle unit has no frame side, so its head and sill come from the
                        ' Mid* locations rather than the Left or Right ones.
                        HeadOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidHead, ptDrawingOffsetList)
                        SillOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidSill, ptDrawingOffsetList)
                        ' With no outer frame edge, the middle unit's plain side offset reuses its
                        ' halved left joint value.
                        SideOffset = LeftWidthOffset
                    Case 3
                        ' Unit 3 mirrors unit 1: frame side on the right, with the shared joint
                        ' (half of MiscHeight) on the left.
                        SideOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightWidth, ptDrawingOffsetList)
                        LeftWidthOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscHeight, ptDrawingOffsetList) / 2
                        RightWidthOffset = SideOffset
                        HeadOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightHead, ptDrawingOffsetList)
                        SillOffset = GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightSill, ptDrawingOffsetList)
                End Select
                DrawingInfo.Parameters.Add("Glass Left Side Offset", LeftWidthOffset)
                DrawingInfo.Parameters.Add("Glass Right Side Offset", RightWidthOffset)
                DrawingInfo.Parameters.Add("Glass Head Offset", HeadOffset)
                DrawingInfo.Parameters.Add("Glass Sill Offset", SillOffset)
                If DrawingInfo.ParametricName <> "Rectangle" Then DrawingInfo.Parameters.Add("Glass Side Offset", SideOffset)

                ' Runs after the offsets above are added, so it sees this unit's final offset
                ' entries. It is called only for this group of product types.
                GetMultiwideHackProportionAdjustment(window, DrawingInfo)

            Case ProductTypes.Window_CasementPivot
                DrawingInfo.Parameters.Add("Glass Operating Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
            ' Three panes, left, center and right, each with full (unhalved) offsets. The left and
            ' right between-glass distances come from BrakeHeight and MiscHeight, matching the
            ' single-hung mapping without the operation swap.
            Case ProductTypes.Window_HingedSeries
                DrawingInfo.Parameters.Add("Glass Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Left Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Left Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Left Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Right Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Right Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Right Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscHeight, ptDrawingOffsetList))
            ' Patio doors here take every shared value from MiscWidth. The interlock and astragal
            ' entries get half and Distance Between Glass gets the full value, so MiscWidth 2
            ' gives 1, 1, 1 and 2.
            Case ProductTypes.Window_SWPatioDoors
                DrawingInfo.Parameters.Add("Glass Operating Interlock Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList) / 2)
                DrawingInfo.Parameters.Add("Glass Operating Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSashHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSashSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Operating Astragal Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList) / 2)
                ' The fixed pane reads the Left* locations, as in the patio-door group above.
                DrawingInfo.Parameters.Add("Glass Fixed Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Fixed Interlock Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList) / 2)
                DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
            ' Same names and locations as the hinged series branch above, so the two lists must be
            ' changed together to stay alike.
            Case ProductTypes.Window_Hinged, ProductTypes.Window_IACExhaustHinged, ProductTypes.Window_MobileHomeSpecialty
                DrawingInfo.Parameters.Add("Glass Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Left Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Left Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Left Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeHeight, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Right Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Right Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Right Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscHeight, ptDrawingOffsetList))
            ' Three stacked rows. Upper, center and lower panes each get their own side, head and
            ' sill offsets. The upper sides read TBInterlockHeight and BrakeWidth, and the center
            ' sides read the two BKOpAFrame break heights.
            Case ProductTypes.Window_HorizontalCascadeSplitUnit
                DrawingInfo.Parameters.Add("Glass Upper Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TBInterlockHeight, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Upper Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BrakeWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Upper Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Upper Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BKOpAFrameWestBrkHeight, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BKOpAFrameEastBrkHeight, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Center Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MidHead, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Lower Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomLeftWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Lower Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomRightWidth, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Lower Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSill, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Glass Lower Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomHead, ptDrawingOffsetList))
                ' The gaps between rows are full values: FrameHeight between upper and center, and
                ' BKOpAFrameHeight between center and lower.
                DrawingInfo.Parameters.Add("Distance Between Upper Center Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FrameHeight, ptDrawingOffsetList))
                DrawingInfo.Parameters.Add("Distance Between Center Lower Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BKOpAFrameHeight, ptDrawingOffsetList))
            Case ProductTypes.Window_VerticalCascadeSplitUnit, ProductTypes.Window_BowWindow, ProductTypes.Window_CascadeSpecialty
                ' Only the bow window gets explicit operating and fixed offsets, with the same
                ' mapping as the casement group. The two cascade types in this case go to the
                ' default helper instead.
                If DrawingInfo.ProductType = ProductTypes.Window_BowWindow Then
                    DrawingInfo.Parameters.Add("Glass Operating Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpWidth, ptDrawingOffsetList))
                    DrawingInfo.Parameters.Add("Glass Operating Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpHead, ptDrawingOffsetList))
                    DrawingInfo.Parameters.Add("Glass Operating Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OpSill, ptDrawingOffsetList))
                    DrawingInfo.Parameters.Add("Glass Fixed Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORWidth, ptDrawingOffsetList))
                    DrawingInfo.Parameters.Add("Glass Fixed Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORHead, ptDrawingOffsetList))
                    DrawingInfo.Parameters.Add("Glass Fixed Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.ORSill, ptDrawingOffsetList))
                    DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
                Else
                    GetDefaultGlassOffsetParameters(window, DrawingInfo, ptDrawingOffsetList)
                End If
            ' Commercial screens add no glass parameters and, unlike Case Else, do not reach the
            ' default helper.
            Case ProductTypes.Window_CommercialScreens
            ' The triple unit takes the default offsets and then adds Distance Between Glass from
            ' MiscWidth on top of them.
            Case ProductTypes.Window_TripleUnit
                GetDefaultGlassOffsetParameters(window, DrawingInfo, ptDrawingOffsetList)
                DrawingInfo.Parameters.Add("Distance Between Glass", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.MiscWidth, ptDrawingOffsetList))
            ' Every product type not listed falls back to the default helper with the same window,
            ' drawing and offset list.
            Case Else
                GetDefaultGlassOffsetParameters(window, DrawingInfo, ptDrawingOffsetList)
        End Select
    End Sub

#End Region


End Class
