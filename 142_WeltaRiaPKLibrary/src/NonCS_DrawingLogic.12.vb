' Maps a window's product type and shape onto the drawing data used for parametric drawing: a
' parametric shape name, a glass pane count, a units-wide count and a parameter list. Each of
' these is written into the DrawingInformation passed by reference. The shape picks a default
' name, and the product type can then override it. Glass counting later reads that name, so the
' name must be set first for the "MultiPanelDoor" check to take effect. For multi-unit products,
' the multiwide routine uses UnitWide, GlassCount, the current unit number and the "Frame Width"
' parameter to shift glass offsets and gather the panes of one unit.
Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "VB Specific Drawing logic below this line.  Will hopefully move these behaviors to CS Drawing Engine at some point."

    ''' <summary>
    ''' Resolves the name in two passes. The shape gives a base name, with "Rectangle" for any shape
    ''' not listed, and then the product type may replace it. Product types whose case is empty, or
    ''' that are not listed, keep the shape name. For example, an rtOctagon on pltSlider stays
    ''' "Octagon", because that case only remaps rtRectCrossBar, rtEllipseN, rtSemicircleN and
    ''' rtEyebrowN.
    ''' </summary>
    Public Overridable Sub GetParametricName(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Dim n As String
        Select Case DrawingInfo.Shape
            Case WindowTypes.rtTriangleSE, WindowTypes.rtTriangleSW
                n = "RightTriangle"
            Case WindowTypes.rtTriangleN, WindowTypes.rtTriangleSemicircle, WindowTypes.rtTriangleOctagon
                n = "IsoscelesTriangle"
            Case WindowTypes.rtClipCornerSE
                n = "ClipCorner"
            Case WindowTypes.rtClipCornerSEandSW
                n = "DoubleClipCorner"
            Case WindowTypes.rtOctagon
                n = "Octagon"
            Case WindowTypes.rtHexagon
                n = "Hexagon"
            Case WindowTypes.rtParallelogramE
                n = "Parallelogram"
            Case WindowTypes.rtParallelogramN
                n = "PitchedParallelogram"
            Case WindowTypes.rtDiamond
                n = "Diamond"
            Case WindowTypes.rtSemicircleN, WindowTypes.rtSemicircleS
                n = "HalfRound"
            Case WindowTypes.rtQuarterSE, WindowTypes.rtQuarterSW
                n = "QuarterCircle"
            Case WindowTypes.rtEyebrowN, WindowTypes.rtEyebrowS
                n = "Eyebrow"
            Case WindowTypes.rtQuarterEyebrowSE, WindowTypes.rtQuarterEyebrowSW
                n = "QuarterEyebrow"
            Case WindowTypes.rtEllipseN, WindowTypes.rtEllipseS
                n = "Ellipse"
            Case WindowTypes.rtQuarterEllipseSE, WindowTypes.rtQuarterEllipseSW
                n = "QuarterEllipse"
            Case WindowTypes.rtGothicEyebrowS, WindowTypes.rtGothicEyebrowN
                n = "GothicEyebrow"
            Case WindowTypes.rtCircle
                n = "FullCircle"
            Case WindowTypes.rtOval
                n = "FullOval"
            Case WindowTypes.rtOgeeEyebrowN, WindowTypes.rtOgeeEyebrowS
                n = "OgeeEyebrow"
            Case WindowTypes.rtElongatedCircleN
                n = "ElongatedCircle"
            Case WindowTypes.rtElongatedHalfCircleN
                n = "ElongatedHalfCircle"
            ' The SW clip corner gets the same name as the SE one.
            Case WindowTypes.rtClipCornerSW 'SLIDER CLIP CORNER - RAW
                n = "ClipCorner"
            Case WindowTypes.rtTraziumTopLeft
                n = "TruncatedHip"
            Case Else
                n = "Rectangle"
        End Select
        Select Case DrawingInfo.ProductType
            ' These products leave the shape-based name unchanged.
            Case ProductTypes.pltArchitecturalSeries, ProductTypes.pltCustomDooliniWindows, ProductTypes.pltNarrowDooliniWindows, ProductTypes.CasementEggCrate, ProductTypes.DCasementEggCrate, ProductTypes.awningEggCrate
                'Do nothing, these window are fully defined with parameteric shape fixed casement, awning with offset sides
            Case ProductTypes.pltSingleHungDooliniWindows, ProductTypes.pltCasementEggcrateDoubleWindow, ProductTypes.pltAwningEggcrateDoubleWindow
                ' IIf with a False condition always returns its second argument, so n becomes
                ' "Slider". The same pattern in the next two cases yields "TripleSlider" and
                ' "QuadDoor".
                n = IIf(False, "EntryDoor", "Slider").ToString
            Case ProductTypes.pltTripleSlideWindows, ProductTypes.pltCasementEggcrateTripleWindow, ProductTypes.pltAwningEggcrateTripleWindow
                n = IIf(False, "EntryDoor", "TripleSlider").ToString
            Case ProductTypes.pltMultiSlideWindows, ProductTypes.pltCasementEggcrateQuadWindow, ProductTypes.pltAwningEggcrateQuadWindow
                n = IIf(False, "EntryDoor", "QuadDoor").ToString
            Case ProductTypes.pltSingleHungWindowsRevel, ProductTypes.pltSingleHungWindows, ProductTypes.DSingleHungwindows, ProductTypes.pltTsDrop
                ' Only the cross-bar rectangle becomes "DoubleHung"; any other shape keeps its
                ' shape name.
                Select Case DrawingInfo.Shape
                    Case WindowTypes.rtRectCrossBar
                        n = "DoubleHung"
                End Select
            Case ProductTypes.pltDoliniWindows, ProductTypes.pltNeoclassicSeries, ProductTypes.DeluxeArchitecturalSeries, ProductTypes.pltRetro, ProductTypes.pltTuscanDoolini, ProductTypes.pltLaFayette, ProductTypes.pltTempo, ProductTypes.pltTempoTS, ProductTypes.pltAlternativeWindows
                n = "Slider"
            Case ProductTypes.pltTripleHungWindows, ProductTypes.pltDoliniTripleWindows, ProductTypes.pltNeoclassicTripleSeries, ProductTypes.pltTempoTripleSlide
                n = "TripleSlider"
            Case ProductTypes.pltNeoclassicDoublePanelDoors, ProductTypes.pltMasterSliderEconomy, ProductTypes.pltHeritageSeries, ProductTypes.pltPorchCenterPivots, ProductTypes.pltDoolini9400Doors, ProductTypes.pltDoliniDoors, ProductTypes.pltDSliders, ProductTypes.DVista, ProductTypes.pltTempoSlider
                n = "QuadDoor"
            Case ProductTypes.pltTripleHung
                n = "TripleHung"
            Case ProductTypes.StileRailDoor, ProductTypes.StileRailTripleDoor, ProductTypes.StileRailDoubleDoor, ProductTypes.StileRailQuadDoor, ProductTypes.StileRailSlideDoor
                n = "StileRailDoor"
            Case ProductTypes.pltSlider, ProductTypes.pltSliderTS, ProductTypes.pltInsulatedSliderPocketDoors
                Select Case DrawingInfo.Shape
                    Case WindowTypes.rtRectCrossBar
                        n = "Slider"
                    Case WindowTypes.rtEllipseN
                        n = "EllipseFrench"
                    Case WindowTypes.rtSemicircleN, WindowTypes.rtEyebrowN
                        n = "EyebrowFrench"
                End Select
            ' Storm door products have no assignment, so they keep the shape name.
            Case ProductTypes.pltStormDoorConsultations, ProductTypes.pltStormDoorSalesOrder, ProductTypes.pltStormDoorSalesLabel, ProductTypes.pltStormDoorSalesQuote, ProductTypes.pltStormDoorLeadInfo, ProductTypes.pltStormDoorTakeOffForm, ProductTypes.pltStormDoorVariableSize, ProductTypes.pltStormDoorLabel, ProductTypes.pltStormDoorDLO, ProductTypes.pltStormDoorALS, ProductTypes.pltStormDoorActual, ProductTypes.pltCoveredStoreDoor, ProductTypes.pltStormDoorLeadCoveredStore, ProductTypes.pltStormDoorLeadCustomInches, ProductTypes.pltStormDoorWorkOrder, ProductTypes.pltStormDoorInvoice

            ' These pocket and single slide products also keep the shape name; in this group only
            ' pltInsulatedSlider is forced to "Slider".
            Case ProductTypes.pltPocketSlidingDoors, ProductTypes.pltPocketSlidingDoorsTS, ProductTypes.pltPocketSlidingDoorsTriple
            Case ProductTypes.pltSingleSlideDoor, ProductTypes.pltInsulatedSliderTS, ProductTypes.pltInsulatedSliderFixed
            Case ProductTypes.pltInsulatedSlider
                n = "Slider"
            Case ProductTypes.pltInsulatedPocketDoor
            Case ProductTypes.FiberglassGarageDoor
                ' The garage door is named "Louver" whatever its shape, and the glass count and
                ' parameter routines also branch on this product type.
                n = "Louver"
        End Select
        DrawingInfo.ParametricName = n
    End Sub
    ''' <summary>
    ''' Sets GlassCount from the product type, then may overwrite it twice. An entry door group
    ''' replaces it, and a "MultiPanelDoor" name replaces that again with the panel question's
    ''' value. Because of that name check, GetParametricName has to run before this method.
    ''' </summary>
    Public Overridable Sub GetGlassCount(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Select Case DrawingInfo.ProductType
            Case ProductTypes.pltSingleHungDooliniWindows, ProductTypes.pltSingleHungWindowsRevel, ProductTypes.pltSingleHungWindows, ProductTypes.DSingleHungwindows, ProductTypes.pltTsDrop, ProductTypes.pltDoliniWindows, ProductTypes.pltNeoclassicSeries, ProductTypes.DeluxeArchitecturalSeries, ProductTypes.pltRetro, ProductTypes.pltTuscanDoolini, ProductTypes.pltLaFayette, ProductTypes.pltTempo, ProductTypes.pltTempoTS, ProductTypes.pltAlternativeWindows, ProductTypes.pltSlider, ProductTypes.pltSliderTS, ProductTypes.pltInsulatedSliderPocketDoors, ProductTypes.pltCasementEggcrateDoubleWindow, ProductTypes.pltAwningEggcrateDoubleWindow
                DrawingInfo.GlassCount = 2
            Case ProductTypes.pltTripleHungWindows, ProductTypes.pltDoliniTripleWindows, ProductTypes.pltNeoclassicTripleSeries, ProductTypes.pltTempoTripleSlide, ProductTypes.pltTripleHung, ProductTypes.pltTripleSlideWindows, ProductTypes.pltTripleCasementDooliniWindows, ProductTypes.pltTempoTriple, ProductTypes.pltCasementEggcrateTripleWindow, ProductTypes.pltAwningEggcrateTripleWindow
                DrawingInfo.GlassCount = 3
            Case ProductTypes.pltNeoclassicDoublePanelDoors, ProductTypes.pltMasterSliderEconomy, ProductTypes.pltHeritageSeries, ProductTypes.pltPorchCenterPivots, ProductTypes.pltDoolini9400Doors, ProductTypes.pltDoliniDoors, ProductTypes.pltDSliders, ProductTypes.DVista, ProductTypes.pltTempoSlider, ProductTypes.pltMultiSlideWindows, ProductTypes.pltCasementEggcrateQuadWindow, ProductTypes.pltAwningEggcrateQuadWindow
                DrawingInfo.GlassCount = 4
            Case ProductTypes.pltInswingFrenchCasementTS, ProductTypes.pltInswingFrenchCasementTripleTS
                DrawingInfo.GlassCount = 1
            Case ProductTypes.pltSingleSlideDoor, ProductTypes.pltInsulatedSlider, ProductTypes.pltInsulatedSliderTS
                DrawingInfo.GlassCount = 1
                ' Of the three products in this case, only pltInsulatedSlider ends with 2.
                If DrawingInfo.ProductType = ProductTypes.pltInsulatedSlider Then DrawingInfo.GlassCount = 2
            ' No assignment here, so GlassCount keeps whatever value DrawingInfo already carried.
            Case ProductTypes.pltInsulatedPocketDoor
            Case ProductTypes.FiberglassGarageDoor
                ' With solid louvers, each slat counts as a pane; otherwise the count is zero.
                If GetLouverMaterial(window) = LouverMaterials.lmSolid Then
                    'If Slats do count
                    DrawingInfo.GlassCount = GetLouverCount(window)
                Else
                    'If slats do not count
                    DrawingInfo.GlassCount = 0
                End If
            Case Else
                DrawingInfo.GlassCount = 1
        End Select


        'ADDITIONAL ENTRY DOOR PANELS AND GLASS CODE
        If window.EntryDoorGroupID > 0 Then
            ' Both counts default to 1. The glass count stays 1 when the group lookup returns
            ' nothing or has no offsets, so the result is then just the slab count.
            Dim intGlassCount As Integer = 1
            Dim intSlabCount As Integer = 1
            Dim entrydoorpanelGroup As EntryDoorSlabGlassOffsetGroup = Nothing

            'get the slab and glass information from the database.
            entrydoorpanelGroup = window.DataAccess.GetEntryDoorSlabGlassOffsetGroup(window)
            If entrydoorpanelGroup IsNot Nothing AndAlso entrydoorpanelGroup.Offsets IsNot Nothing AndAlso entrydoorpanelGroup.Offsets.Count > 0 Then
                intGlassCount = entrydoorpanelGroup.Offsets.Count
            End If

            intSlabCount = SetEntryDoorSlabCount(window, DrawingInfo)
            ' The result is panes per slab times slabs. For example, 3 offsets and 2 slabs give 6.
            DrawingInfo.GlassCount = (intGlassCount * intSlabCount)
        End If

        If DrawingInfo.ParametricName = "MultiPanelDoor" Then
            ' The question is found by its exact text; if it is absent, the earlier count stays.
            Dim question As Question = window.QuestionGroups.FindQuestion("Number of Panels")
            If question IsNot Nothing Then

                DrawingInfo.GlassCount = question.CurrentFloatValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets how many side-by-side units the frame holds: 2 for double products, 3 for triple
    ''' products and 1 for all others. The multiwide routine divides by this value.
    ''' </summary>
    Public Overridable Sub GetUnitWide(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Select Case DrawingInfo.ProductType
            Case ProductTypes.pltDoubleCasement, ProductTypes.pltFrenchCasement, ProductTypes.pltInswingFrenchCasementTS, ProductTypes.pltDoubleCasementDooliniWindows, ProductTypes.pltCasementEggcrateDoubleWindow, ProductTypes.pltAwningEggcrateDoubleWindow, ProductTypes.pltTempoDouble
                DrawingInfo.UnitWide = 2
            Case ProductTypes.pltTripleCasement, ProductTypes.pltTripleCasementDooliniWindows, ProductTypes.pltInswingFrenchCasementTripleTS, ProductTypes.pltTempoTriple, ProductTypes.pltCasementEggcrateTripleWindow, ProductTypes.pltAwningEggcrateTripleWindow
                DrawingInfo.UnitWide = 3
            Case Else
                DrawingInfo.UnitWide = 1
        End Select
    End Sub
    ''' <summary>
    ''' Starts with a new empty list, so values from any earlier call are dropped; each following
    ''' call then adds to or adjusts that list in this order. A "MultiPanelDoor" takes the
    ''' multi-panel parameters in place of both the sliding and bifold door sets. The 3D defaults
    ''' are applied last, after every other step.
    ''' </summary>
    Public Overridable Sub GetParameters(ByVal window As AWindow, ByRef drawingInfo As DrawingInformation, ByVal detailDrawingID As Integer)
        drawingInfo.Parameters = New ParametricParameterList
        GetGenericDimensionalParameters(window, drawingInfo)
        GetOperationParameters(window, drawingInfo)
        GetGlassOffsetParameters(window, drawingInfo)
        GetDLOOffsetParameters(window, drawingInfo)
        GetProportionParameters(window, drawingInfo)
        GetAdditionalDetailsOffsetParameters(window, drawingInfo)
        GetEntryDoorParameters(window, drawingInfo)
        SyncQuestionToDrawingParams(window, drawingInfo)
        If drawingInfo.ParametricName = "MultiPanelDoor" Then
            GetMultiPanelParameters(window, drawingInfo)
        Else
            GetMultiPanelSlidingDoorParameters(window, drawingInfo)
            GetMultiBifoldDoorParameters(window, drawingInfo)
        End If
        GetWindowFashionParameters(window, drawingInfo)
        ' Louver parameters are added only for the garage door, which is also the only product
        ' named "Louver" above.
        If drawingInfo.ProductType = ProductTypes.FiberglassGarageDoor Then GetLouverParameters(window, drawingInfo)

        ''CONVERT DETAILS DRAWING TO IMAGE OBJECT
        If drawingInfo.ParametricName = "ImageRegion" Then Call GetImageRegionParameters(window, drawingInfo)

        Set3DDrawingParameterDefaults(drawingInfo)
    End Sub
    Private Sub SyncQuestionToDrawingParams(ByVal window As AWindow, ByRef drawingInfo As DrawingInformation)
        If window IsNot Nothing Then Return
    End Sub
    ''' <summary>
    ''' Shifts the glass side offsets so that the shared parameters describe a single unit of a
    ''' multi-wide frame, then collects that unit's panes. For example, with Frame Width 90,
    ''' UnitWide 3 and CurrentUnitProcessing 2, left is 90*(1/3)=30 and right is 90*(1/3)=30. For
    ''' unit 1, left is 0 and right is 60.
    ''' </summary>
    Private Sub ApplyMultiwideHack(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        'this is a little fucked up.  It is essentially shifting from unit 1 from unit 2 or 3, so the various different call routines all work correctly
        'THIS HAS TO BE DONE IN THIS FLAKY ORDER (add offset, PopulateParametersFromWindow, update parameters)
        'UNLESS WE COME UP WITH A SUPER CLEVER WAY TO AVOID DOING THE PARAMETER POPULATION TWICE
        'I BEG YOU DO NOT CHANGE THESE AROUND!
        'THEY CAN'T GO BEFORE IT IS POPULATED BECAUSE THE POPULATION WIPES OUT THESE VALUES IN THE POPULATION SUB
        'THEY CAN'T GO AFTER IT BELOW BECAUSE PARAMETERS GET ADDED (LIKE THE CLIP LINES) DO NOT HAVE POSITIONS IN THE 2ND PARAMETER LIST
        Dim left As Single = GetMultiwideOverallGlassWidth(window, DrawingInfo) * ((DrawingInfo.CurrentUnitProcessing - 1) / DrawingInfo.UnitWide)
        Dim right As Single = GetMultiwideOverallGlassWidth(window, DrawingInfo) * ((DrawingInfo.UnitWide - DrawingInfo.CurrentUnitProcessing) / DrawingInfo.UnitWide)
        Dim i As Integer
        ' The shift is added to the existing values, so running this twice on the same list shifts
        ' the offsets twice.
        For Each p As ParametricParameter In DrawingInfo.Parameters
            Select Case p.Name
                Case "Glass Left Side Offset"
                    DrawingInfo.Parameters.SetValue(p.Name, p.FloatValue + left)
                Case "Glass Right Side Offset"
                    DrawingInfo.Parameters.SetValue(p.Name, p.FloatValue + right)
            End Select
        Next
        ' A fresh list is built on every call, so panes from the previous unit do not carry over.
        DrawingInfo.CurrentUnitGlassList = New GlassList
        If window.glass.Count > 0 Then
            ' Panes are taken in blocks of GlassCount. With GlassCount 2, unit 2 takes indexes 2
            ' and 3. Indexes past the end of window.glass are skipped, so a short glass list gives
            ' a smaller or empty block.
            For i = DrawingInfo.GlassCount * DrawingInfo.CurrentUnitProcessing - DrawingInfo.GlassCount To DrawingInfo.GlassCount * DrawingInfo.CurrentUnitProcessing - 1
                If i <= window.glass.Count - 1 Then DrawingInfo.CurrentUnitGlassList.Add(window.glass(i))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Overridable, so a subclass can measure the overall width differently. Here it reads "Frame
    ''' Width" from the current parameter list, so that parameter must already be populated before
    ''' the multiwide shift runs.
    ''' </summary>
    Public Overridable Function GetMultiwideOverallGlassWidth(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation) As Single
        Return (DrawingInfo.Parameters("Frame Width").FloatValue)
    End Function
#End Region

End Class
