' Builds the named parameters a parametric drawing needs for one window. Each routine reads the
' window's product type, question answers, drawing offsets or parent windowset, group and wrapping
' geometry, then writes values into the DrawingInformation's Parameters collection under fixed
' string names. Later steps read those values back by the same names. Many routines are
' Overridable hooks so derived classes can change or fill them. For multi-panel units,
' GetMultiPanelParameters writes the raw values first, and UpdateMultiPanelParameters then derives
' the pocket, the operation and each panel's width from them.
Imports System.Drawing.Drawing2D

Imports WeltaRia.QnAHelpers
Imports WeltaRia.WindowHelpers
Imports WeltaRia.DrawingText
Imports WeltaRia.PKLibrary.DrawingLogicHelpers
Imports WeltaRia.PKLibrary.DimensionHelper
Imports WeltaRia.PKLibrary.Multipanel20
Imports WeltaRia.PKLibrary.MultiPanelHelpers
Imports WeltaRia.EntryDoor


Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "MultiPanelDoor Parametrics"

    ''' <summary>
    ''' Gets the MultiPanelDoor daylight opening offset parameters.
    ''' </summary>
    ''' <param name="window">Current window to build the drawing for.</param>
    ''' <param name="drawingInfo">Reference to the currently active <see cref="DrawingInformation"/> object.</param>
    ''' <param name="lOffsetList">Reference to a list of offset values. If upon calling this routine, <paramref name="lOffsetList"/> is null, then it will be initially populated.</param>
    Private Sub GetMultiPanelDloOffsetParameters(ByVal window As AWindow, ByVal drawingInfo As DrawingInformation, ByRef lOffsetList As DrawingOffsetList)
        ' The same lOffsetList is handed ByRef to all four lookups, so every lookup in this call
        ' works from one shared list. Each result is stored as "Daylight Opening <side> Offset",
        ' in the order Head, Sill, Left Side, Right Side.
        drawingInfo.Parameters.Add(String.Format("Daylight Opening {0} Offset", "Head"), GetDaylightOpeningOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Head, lOffsetList))
        drawingInfo.Parameters.Add(String.Format("Daylight Opening {0} Offset", "Sill"), GetDaylightOpeningOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Sill, lOffsetList))
        drawingInfo.Parameters.Add(String.Format("Daylight Opening {0} Offset", "Left Side"), GetDaylightOpeningOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Left, lOffsetList))
        drawingInfo.Parameters.Add(String.Format("Daylight Opening {0} Offset", "Right Side"), GetDaylightOpeningOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Right, lOffsetList))
    End Sub

#End Region

#Region "Additional Details Parameters"
    ''' <summary>
    ''' Setting up parameters that correlate to a window's complimentary product's interlock locations
    ''' </summary>
    ''' <param name="window">Current window to get the complimentary interlock offset for</param>
    ''' <param name="DrawingInfo">Drawing Information object to put the parameters into</param>
    Public Overridable Sub GetAdditionalDetailsOffsetParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        ' Starts as Nothing and is passed ByRef to each GetAdditionalDetailOffsetValue call in the
        ' Rakewall branch, so the five lookups share one list.
        Dim lOffsetList As DrawingOffsetList = Nothing
        Select Case DrawingInfo.ProductType
            ' Sliding and swing products get a single interlock detail whose offset is measured
            ' from the interlock centre and fixed at zero.
            Case ProductTypes.DualSlider, ProductTypes.TripleSlider, ProductTypes.DoubleDualSlider, ProductTypes.SliderHoldDown, ProductTypes.DualSwing, ProductTypes.DoubleDualSwing
                DrawingInfo.Parameters.Add("Additional Detail 1 Type", "Interlock")
                DrawingInfo.Parameters.Add("Additional Detail 1 Interlock Offset from Center of Interlock", 0.0F)

            ' Fixed products use the same "Interlock" type but a differently named offset
            ' parameter, also zero.
            Case ProductTypes.FixedWindowNarrowStile, ProductTypes.FixedWindowWideStile, ProductTypes.FixedWindow, ProductTypes.FixedWindowNarrowStileSO, ProductTypes.FixedWindowWideStileSO
                DrawingInfo.Parameters.Add("Additional Detail 1 Type", "Interlock")
                DrawingInfo.Parameters.Add("Additional Detail 1 Interlock Offset", 0.0F)

            Case ProductTypes.LXWindowNarrowStile, ProductTypes.LXWindowWideStile, ProductTypes.FixedLightSO
                ' Only units before the last one across get offsets. The last unit
                ' (CurrentUnitProcessing = UnitWide) gets no Additional Detail parameters at all.
                If DrawingInfo.CurrentUnitProcessing < DrawingInfo.UnitWide Then
                    DrawingInfo.Parameters.Add("Additional Detail 1 Sill Offset", 0.0F)
                    DrawingInfo.Parameters.Add("Additional Detail 1 Head Offset", 0.0F)
                    ' The left offset is the frame width times the fraction of units processed so
                    ' far. VB's "/" returns a floating result, so integer units don't truncate.
                    ' Example: Frame Width 90, UnitWide 3, unit 1 gives 90 × (1/3) = 30.
                    DrawingInfo.Parameters.Add("Additional Detail 1 Left Side Offset", CSng(DrawingInfo.Parameters.GetFloatValue("Frame Width", 0) * (DrawingInfo.CurrentUnitProcessing / DrawingInfo.UnitWide)))
                    DrawingInfo.Parameters.Add("Additional Detail 1 Right Side Offset", 0.0F)
                End If

            Case ProductTypes.MultiPanelBifoldDoor, ProductTypes.MultiPanelDoor, ProductTypes.MultiPanelBypassingDoor, ProductTypes.MultiPanelBypassingSherlineSeal, ProductTypes.MultiPanelBypassingPictureWindow, ProductTypes.MultiPanelBifoldSherlineSeal, ProductTypes.MultiPanelBifoldPictureWindow, ProductTypes.MultiPanelPivotDoor, ProductTypes.MultiPanelFixed, ProductTypes.MultiPanelPivotPictureWindow, ProductTypes.MultiPanelPivotSherlineSeal, ProductTypes.MultiPanelStackingDoor, ProductTypes.MultiPanelStackingPictureWindow, ProductTypes.MultiPanelStackingSherlineSeal, ProductTypes.MultiPanelLiftSlideDoor, ProductTypes.MultiPanelLiftSlidePictureWindow, ProductTypes.MultiPanelLiftSlideSherlineSeal, ProductTypes.MultiPanelPocketDoor, ProductTypes.MultiPanelPocketPictureWindow, ProductTypes.MultiPanelPocketSherlineSeal, ProductTypes.MultiPanelWindow, ProductTypes.MultiPanelFixedSherlineSeal
                Dim lFrameWidth As Single = DrawingInfo.Parameters.GetFloatValue("Frame Width", 0)
                ' Splits the frame into equal unit widths. The per-unit slice then locates the
                ' current (1-based) unit between the frame edges.
                Dim lEachWindowWidth As Single = lFrameWidth / DrawingInfo.UnitWide

                DrawingInfo.Parameters.Add("Additional Detail 1 Sill Offset", 0.0F)
                DrawingInfo.Parameters.Add("Additional Detail 1 Head Offset", 0.0F)
                ' Worked example: Frame Width 120, UnitWide 4, unit 2 gives an each-width of 30, a
                ' left offset of 30 × 1 = 30 and a right offset of 120 − 60 = 60. Unit 1 always
                ' has a left offset of 0.
                DrawingInfo.Parameters.Add("Additional Detail 1 Left Side Offset", lEachWindowWidth * (DrawingInfo.CurrentUnitProcessing - 1))
                DrawingInfo.Parameters.Add("Additional Detail 1 Right Side Offset", lFrameWidth - (lEachWindowWidth * DrawingInfo.CurrentUnitProcessing))
                ' Marks this detail as a boundary between operating sections for the multi-panel
                ' drawing.
                DrawingInfo.Parameters.Add("Additional Detail 1 Is Operation Boundary", "Yes")

            ' These products have two interlocks, so two numbered details are written, both with
            ' zero centre offsets.
            Case ProductTypes.DoubleSwing, ProductTypes.DoubleHungVinyl, ProductTypes.DoubleHungWood
                DrawingInfo.Parameters.Add("Additional Detail 1 Type", "Interlock 1")
                DrawingInfo.Parameters.Add("Additional Detail 1 Interlock Offset from Center of Interlock", 0.0F)
                DrawingInfo.Parameters.Add("Additional Detail 2 Type", "Interlock 2")
                DrawingInfo.Parameters.Add("Additional Detail 2 Interlock Offset from Center of Interlock", 0.0F)
            Case ProductTypes.RakewallWindowWill
                ' Single.MinValue serves as the "no offset found" result. Each side's parameter is
                ' added only when a real value comes back, so missing sides leave no parameter.
                Dim dOffsetValue As Single = GetAdditionalDetailOffsetValue(window, OffsetLocations.Sill, 1, lOffsetList)
                If dOffsetValue > Single.MinValue Then
                    DrawingInfo.Parameters.Add("Additional Detail 1 Sill Offset", dOffsetValue)
                End If
                dOffsetValue = GetAdditionalDetailOffsetValue(window, OffsetLocations.Head, 1, lOffsetList)
                If dOffsetValue > Single.MinValue Then
                    DrawingInfo.Parameters.Add("Additional Detail 1 Head Offset", dOffsetValue)
                End If
                dOffsetValue = GetAdditionalDetailOffsetValue(window, OffsetLocations.Side, 1, lOffsetList)
                If dOffsetValue > Single.MinValue Then
                    DrawingInfo.Parameters.Add("Additional Detail 1 Side Offset", dOffsetValue)
                End If
                dOffsetValue = GetAdditionalDetailOffsetValue(window, OffsetLocations.RightSide, 1, lOffsetList)
                If dOffsetValue > Single.MinValue Then
                    DrawingInfo.Parameters.Add("Additional Detail 1 Right Side Offset", dOffsetValue)
                End If
                dOffsetValue = GetAdditionalDetailOffsetValue(window, OffsetLocations.LeftSide, 1, lOffsetList)
                If dOffsetValue > Single.MinValue Then
                    DrawingInfo.Parameters.Add("Additional Detail 1 Left Side Offset", dOffsetValue)
                End If
        End Select

        ' This second switch is keyed on the parametric name, not the product type, and runs after
        ' the first one. A QuadDoor parametric therefore gets its two interlocks and centre
        ' astragal on top of whatever the product-type branch added.
        Select Case DrawingInfo.ParametricName
            Case "QuadDoor"
                DrawingInfo.Parameters.Add("Additional Detail 1 Type", "Interlock 1")
                DrawingInfo.Parameters.Add("Additional Detail 1 Interlock Offset from Operating", 0.0F)
                DrawingInfo.Parameters.Add("Additional Detail 2 Type", "Interlock 2")
                DrawingInfo.Parameters.Add("Additional Detail 2 Interlock Offset from Operating", 0.0F)
                DrawingInfo.Parameters.Add("Additional Detail 3 Type", "Astragal")
                DrawingInfo.Parameters.Add("Additional Detail 3 Astragal Offset from Center", 0.0F)
        End Select

    End Sub

#End Region

#Region "Entry Door Parameters Methods"

    ''' <summary>
    ''' Entry Doors - Set the number of slabs for a door.  The number of slabs is based on the door product type.
    ''' </summary>
    Public Overridable Function SetEntryDoorSlabCount(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation) As Integer
        ' Defaults to one slab. Product types whose name lacks "door", or lacks any multiplier
        ' word, stay at 1.
        Dim nSlabCount As Integer = 1

        'get the product name and lowercase it
        Dim sProductName As String = DrawingInfo.ProductType.ToString.ToLower

        ' Matches on the lower-cased enum name. Example: a type named DoubleDoor becomes
        ' "doubledoor" and yields 2. DoubleDualSwing has no "door", so it yields 1. "double" is
        ' tested before "triple" and "quad", so the first word found wins.
        If sProductName.Contains("door") Then
            'if it's a door, configure the door based on the product type
            If sProductName.Contains("double") Then
                nSlabCount = 2
            ElseIf sProductName.Contains("triple") Then
                nSlabCount = 3
            ElseIf sProductName.Contains("quad") Then
                nSlabCount = 4
            End If
        End If

        Return nSlabCount

    End Function
    ''' <summary>
    ''' Entry Doors - set the required parameters.
    ''' </summary>
    Public Overridable Sub GetEntryDoorParameters(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation)

    End Sub

#End Region


#Region "IMAGE REGION PARAMETERS"

    ''' <summary>
    ''' Computes the drawing's image bounds. It starts from the rectangle of the window's group,
    ''' widens it to cover the wrapping, the common area and each wrapped window, and then writes
    ''' the bounds plus a padding buffer.
    ''' </summary>
    Public Overridable Sub GetImageRegionParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)

        ' With no window, no parameters are written.
        If window IsNot Nothing Then
            Dim lSidePad As Single
            ' Seeded with Single.MaxValue so the first windowset's start replaces them in the
            ' minimum search. They keep these seeds when the window has no parent windowset or
            ' group.
            Dim lMinWindowStartX As Single = Single.MaxValue
            Dim lMinWindowStartY As Single = Single.MaxValue
            Dim lWindowGroupWidth As Single = Single.MaxValue
            Dim lWindowGroupHeight As Single = Single.MaxValue

            If window.ParentWindowset IsNot Nothing AndAlso window.ParentWindowset.ParentWindowGroup IsNot Nothing Then
                ' The group origin is the smallest StartX and the smallest StartY over all its
                ' windowsets, taken separately, so the two minima may come from different sets.
                For Each lWindowSet As Windowset In window.ParentWindowset.ParentWindowGroup.WindowSets
                    If lWindowSet.StartX < lMinWindowStartX Then
                        lMinWindowStartX = lWindowSet.StartX
                    End If

                    If lWindowSet.StartY < lMinWindowStartY Then
                        lMinWindowStartY = lWindowSet.StartY
                    End If
                Next

                lWindowGroupWidth = window.ParentWindowset.ParentWindowGroup.GetWidth()
                lWindowGroupHeight = window.ParentWindowset.ParentWindowGroup.GetHeight()

                ' AddOrSetValue overwrites existing values, so calling this again for another
                ' window in the same drawing updates the group figures rather than duplicating
                ' them.
                DrawingInfo.Parameters.AddOrSetValue("Window Group Width", lWindowGroupWidth)
                DrawingInfo.Parameters.AddOrSetValue("Window Group Height", lWindowGroupHeight)
                DrawingInfo.Parameters.AddOrSetValue("Window Group StartY", lMinWindowStartY)
                DrawingInfo.Parameters.AddOrSetValue("Window Group StartX", lMinWindowStartX)
            End If

            ' The group rectangle runs from the minimum start to start plus the group's width and
            ' height.
            Dim lBoundingArea As RectangleF = RectangleF.FromLTRB(left:=lMinWindowStartX, top:=lMinWindowStartY, _
                                         right:=lMinWindowStartX + lWindowGroupWidth, bottom:=lMinWindowStartY + lWindowGroupHeight)

            'Start with the window group then expand to include the wrapping and common limits and the window boundaries to extend the rectangle.
            If window.ParentWrapping IsNot Nothing AndAlso window.ParentCommon IsNot Nothing Then
                Dim lPCLimits As RectangleF = window.ParentWrapping.GetPC(Nothing).Limits
                ' A limit rectangle is merged when either its width or its height is non-zero.
                ' This skips only fully empty limits, which would otherwise pull the union toward
                ' their location.
                If Not (lPCLimits.Width = 0.0F) Or Not (lPCLimits.Height = 0.0F) Then
                    lBoundingArea = RectangleF.Union(lBoundingArea, lPCLimits)
                End If

                lPCLimits = window.ParentCommon.GetPC(Nothing).Limits
                If Not (lPCLimits.Width = 0.0F) Or Not (lPCLimits.Height = 0.0F) Then
                    lBoundingArea = RectangleF.Union(lBoundingArea, lPCLimits)
                End If

                For Each lWindow As AWindow In window.ParentWrapping.Windows
                    lPCLimits = lWindow.GetPC(Nothing).Limits
                    If Not (lPCLimits.Width = 0.0F) Or Not (lPCLimits.Height = 0.0F) Then
                        lBoundingArea = RectangleF.Union(lBoundingArea, lPCLimits)
                    End If
                Next
            End If
            ' The buffer is 10% of the group width. For example, a width of 200 gives a pad of 20.
            lSidePad = lWindowGroupWidth * 0.1F

            DrawingInfo.Parameters.AddOrSetValue("Image Region Buffer", lSidePad)
            DrawingInfo.Parameters.AddOrSetValue("Image Region Left Bound", lBoundingArea.Left)
            ' The "Top Bound" parameter receives the rectangle's Bottom (Y + Height, the larger
            ' Y), and "Bottom Bound" receives Top. The drawing's vertical bounds are therefore the
            ' reverse of RectangleF's naming.
            DrawingInfo.Parameters.AddOrSetValue("Image Region Top Bound", lBoundingArea.Bottom)
            DrawingInfo.Parameters.AddOrSetValue("Image Region Right Bound", lBoundingArea.Right)
            DrawingInfo.Parameters.AddOrSetValue("Image Region Bottom Bound", lBoundingArea.Top)
        End If
    End Sub

#End Region

#Region "Window Fashion Parameters"
    ''' <summary>
    ''' The base implementation adds no parameters. Derived classes override it to supply
    ''' window-fashion values.
    ''' </summary>
    Public Overridable Sub GetWindowFashionParameters(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation)
    End Sub


#End Region

#Region "Louver Parameters"

    ''' <summary>
    ''' Detail sizes come from drawing offsets that default to 0 and share one offset list. The
    ''' counts and material come from the louver question answers, and the material is stored as its
    ''' enum name.
    ''' </summary>
    Private Sub GetLouverParameters(ByVal sourceWindow As AWindow, ByVal drawingInfo As DrawingInformation)
        Dim lOffsetList As DrawingOffsetList = Nothing
        drawingInfo.Parameters.Add("DetailWidth", GetDrawingOffset(sourceWindow, "DetailWidth", 0, lOffsetList))
        drawingInfo.Parameters.Add("DetailHeight", GetDrawingOffset(sourceWindow, "DetailHeight", 0, lOffsetList))
        drawingInfo.Parameters.Add("LouverCount", GetLouverCount(sourceWindow))
        drawingInfo.Parameters.Add("EgressLouverCount", GetLouverEgressCount(sourceWindow))
        drawingInfo.Parameters.Add("LouverMaterial", GetLouverMaterial(sourceWindow).ToString)
    End Sub

    ''' <summary>
    ''' Returns Vinyl when the "Louver Options" group, its "Louver Material" question or its answer
    ''' is missing, and also when the answer's backend name is "Glass". Any other answered backend
    ''' name gives Louver.
    ''' </summary>
    Public Overridable Function GetLouverMaterial(ByVal sourceWindow As AWindow) As LouverMaterials
        Dim lQuestion As Question = Nothing
        Dim lGroup As QuestionGroup = sourceWindow.QuestionGroups("Louver Options")
        Dim lMaterial As LouverMaterials = LouverMaterials.Vinyl

        If lGroup IsNot Nothing Then
            lQuestion = lGroup.Questions("Louver Material")
        End If

        If lQuestion IsNot Nothing AndAlso lQuestion.CurrentAnswer IsNot Nothing Then
            If lQuestion.CurrentAnswerBackendName <> "Glass" Then
                lMaterial = LouverMaterials.Louver
            End If
        End If

        Return lMaterial
    End Function

    Public Overridable Function GetLouverEgressCount(ByVal sourceWindow As AWindow) As Integer
        ' CInt rounds the float answer to the nearest integer, with halves going to the even
        ' neighbour (2.5 gives 2, 3.5 gives 4).
        Return CInt(GetQuestionFloatValue(sourceWindow, "Louver Options", "Egress Louver Count"))
    End Function

    Public Overridable Function GetLouverCount(ByVal sourceWindow As AWindow) As Integer
        ' Same rounding as the egress count, applied to the "Louver Count" answer.
        Return CInt(GetQuestionFloatValue(sourceWindow, "Louver Options", "Louver Count"))
    End Function


#End Region

#Region "Multi-Panel Door/Window"

    ''' <summary>
    ''' Populates Drawing Parameters for Multi-Panel Sliding Dor
    ''' </summary>
    Public Overridable Sub GetMultiPanelSlidingDoorParameters(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation)
    End Sub

    ''' <summary>
    ''' Populates Drawing Parameters for Multi-Panel Bifold Dor
    ''' </summary>
    Public Overridable Sub GetMultiBifoldDoorParameters(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation)
    End Sub

    ''' <summary>
    ''' This function enables a user to define fully custom behavior for generating Drawing Parameters for Multi-Panel Sliding
    ''' </summary>
    Public Overridable Sub GetMultiPanelParameters(ByVal unit As AWindow, ByVal drawingInfo As DrawingInformation)
        ' The four frame-to-panel offsets and the two panel offsets at the end all share this list
        ' and default to 0 when no offset is found.
        Dim lOffsetList As DrawingOffsetList = Nothing
        drawingInfo.Parameters.Add("Frame To Panel Left Side Offset", GetDrawingOffset(unit, "FrameToPanelLeftSideOffset", 0, lOffsetList))
        drawingInfo.Parameters.Add("Frame To Panel Right Side Offset", GetDrawingOffset(unit, "FrameToPanelRightSideOffset", 0, lOffsetList))
        drawingInfo.Parameters.Add("Frame To Panel Head Offset", GetDrawingOffset(unit, "FrameToPanelHeadOffset", 0, lOffsetList))
        drawingInfo.Parameters.Add("Frame To Panel Sill Offset", GetDrawingOffset(unit, "FrameToPanelSillOffset", 0, lOffsetList))

        Dim lCurrentQuestion As Question = Nothing

        ' Stored as the raw answer string. UpdateMultiPanelParameters later replaces it with a
        ' parsed operation value.
        lCurrentQuestion = unit.QuestionGroups.FindQuestion("Panel Operation")
        If lCurrentQuestion IsNot Nothing Then
            drawingInfo.Parameters.Add("Panel Operation", lCurrentQuestion.CurrentStringValue)
        End If

        ' Adding the Product Type as a parameter so that it can be used in different OPcode in same questionfile.
        drawingInfo.Parameters.Add("Product Type", drawingInfo.ProductType.ToString())

        ' Adding the Quantity (NumberOfPanels) as a parameter.
        lCurrentQuestion = unit.QuestionGroups.FindQuestion("Number of Panels")
        If lCurrentQuestion IsNot Nothing Then
            ' Panel and track counts are stored as float values straight from the answers and are
            ' skipped when the question doesn't exist.
            drawingInfo.Parameters.Add("Number of Panels", lCurrentQuestion.CurrentFloatValue)
        End If

        lCurrentQuestion = unit.QuestionGroups.FindQuestion("Number of Tracks")
        If lCurrentQuestion IsNot Nothing Then
            drawingInfo.Parameters.Add("Number of Tracks", lCurrentQuestion.CurrentFloatValue)
        End If

        ' Windowset Dimension which is used to add Paramters.
        Dim lWindowsetDimensionValue As Single = Nothing
        ' Assigning Nothing to a Single gives 0, and "> Nothing" compares against 0. Each
        ' windowset dimension is therefore added only when it is positive.
        If unit.ParentWindowset IsNot Nothing Then
            lWindowsetDimensionValue = unit.ParentWindowset.Dimensions.GetDimensionValue("Overall Track Length")
            If lWindowsetDimensionValue > Nothing Then
                drawingInfo.Parameters.Add("Overall Track Length", lWindowsetDimensionValue)
            End If

            lWindowsetDimensionValue = unit.ParentWindowset.Dimensions.GetDimensionValue("Pocket Length")
            If lWindowsetDimensionValue > Nothing Then
                drawingInfo.Parameters.Add("Pocket Length", lWindowsetDimensionValue)
            End If
        End If

        ' This switch uses the unit's own ProductType, while the "Product Type" parameter above
        ' comes from drawingInfo. Sliding doors and picture windows take the pocket side from the
        ' question, and the sherline-seal variant is always "Both". Other types add no pocket
        ' location.
        Select Case unit.ProductType
            Case ProductTypes.MultiPanelSlidingDoor, ProductTypes.MultiPanelSlidingPictureWindow
                lCurrentQuestion = unit.QuestionGroups.FindQuestion("Pocket Location")
                If lCurrentQuestion IsNot Nothing Then
                    drawingInfo.Parameters.Add("Pocket Location", lCurrentQuestion.CurrentStringValue)
                End If
            Case ProductTypes.MultiPanelSlidingSherlineSeal
                drawingInfo.Parameters.Add("Pocket Location", "Both")
        End Select
        drawingInfo.Parameters.Add("Panel Position Offset", GetDrawingOffset(unit, "PanelPositionOffset", 0, lOffsetList))
        drawingInfo.Parameters.Add("Meeting Panel Offset", GetDrawingOffset(unit, "MeetingPanelOffset", 0, lOffsetList))
    End Sub

    '' Any update required on drawing parameters for Multi Panels.
    Public Overridable Sub UpdateMultiPanelParameters(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation)

        ' Expects the parameters GetMultiPanelParameters wrote, because it reads "Panel Operation"
        ' and "Overall Track Length" back by name.
        Dim lPocketLocation As MultiPanelHelpers.PocketLocations = MultiPanelHelpers.GetPocketLocation(DrawingInfo.Parameters)

        ' Remove the Overall Track Length for product types that does not have pocket to prevent display in drawing.
        If lPocketLocation = MultiPanelHelpers.PocketLocations.None Then
            ' A pocket location of None means the product has no pocket, so the track length is
            ' dropped to keep it off the drawing.
            Dim lParameterIndex As Integer = DrawingInfo.Parameters.IndexOf("Overall Track Length")
            If lParameterIndex > 0 Then
                DrawingInfo.Parameters.RemoveAt(lParameterIndex)
            End If
        End If

        Dim lPanelOperation As ParametricParameter = DrawingInfo.Parameters("Panel Operation")
        If lPanelOperation IsNot Nothing Then
            ' Converts the stored answer text into an operation value that depends on the pocket
            ' location, overwriting the parameter in place.
            lPanelOperation.Value = MultiPanelHelpers.ParseOperation(lPanelOperation.StringValue, lPocketLocation)
        End If

        ' Calculating Panels Information.
        Dim lToFrameWidth As Single = DrawingInfo.Parameters.GetFloatValue("Frame Width", -1) - CSng(MultiPanelHelpers.GetFrameToPanelOffsets(DrawingInfo.Parameters).WidthOffset)
        Dim lPanelInfoList As New MultiPanelHelpers.PanelInfoList(DrawingInfo.Parameters)

        ' An explicit calculation type forces even panel or even glass widths. Otherwise even
        ' panel widths are computed only when no panel widths were already set, so preset widths
        ' are kept.
        Select Case MultiPanelHelpers.GetCalculationType(DrawingInfo.Parameters)
            Case WidthCalculationTypes.PanelWidth
                lPanelInfoList.CalculateEvenPanel(lToFrameWidth)

            Case MultiPanelHelpers.WidthCalculationTypes.GlassWidth
                lPanelInfoList.CalculateEvenGlass(lToFrameWidth)

            Case Else
                If lPanelInfoList.PanelWidthsSet = False Then ' If Panels Width is not set then Even Panel Width calculation.
                    lPanelInfoList.CalculateEvenPanel(lToFrameWidth)
                End If
        End Select

        ' Add Panels Width to list of panels.
        For lPanelIndex As Integer = 1 To lPanelInfoList.Count
            Dim lPanelInfo As MultiPanelHelpers.PanelInfo = lPanelInfoList(lPanelIndex - 1)
            DrawingInfo.Parameters.AddOrSetValue(String.Format("Panel {0} {1}", lPanelIndex.ToString, "Panel Width"), lPanelInfo.Width)
            ' Single.Epsilon marks "no meeting offset". A position offset is written only for
            ' meeting panels when a real offset exists.
            If lPanelInfo.MeetingPanel AndAlso lPanelInfoList.MeetingPanelOffset <> Single.Epsilon Then
                DrawingInfo.Parameters.AddOrSetValue(String.Format("Panel {0} {1}", lPanelIndex.ToString, "Panel Position Offset"), lPanelInfoList.MeetingPanelOffset)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True only when the main window's cached drawing info exists and its parametric name is
    ''' exactly "MultiPanelDoor". A Nothing window or a cache miss gives False.
    ''' </summary>
    Private Function IsUsingMultiPanelParametric(ByVal SourceWindow As AWindow) As Boolean
        If SourceWindow IsNot Nothing Then
            Dim lMainDrawingInfo As New DrawingInformation
            If TryGetDrawingInfoCache(GetMainWindow(SourceWindow), lMainDrawingInfo) Then
                If lMainDrawingInfo.ParametricName = "MultiPanelDoor" Then Return True
            End If
        End If
        Return False
    End Function

    Private Function IsUsingMultiPanelParametric(ByVal SourceWrap As MIREVELWrapping) As Boolean
        ' Judges the whole wrapping by its first window. AndAlso short-circuits, so Windows(0) is
        ' read only when the list exists and is non-empty.
        Return (SourceWrap IsNot Nothing AndAlso SourceWrap.Windows IsNot Nothing AndAlso SourceWrap.Windows.Count > 0) AndAlso _
               IsUsingMultiPanelParametric(SourceWrap.Windows(0))
    End Function

#End Region

#Region "Image File Name Formatting"

    ''' <summary>
    ''' VB string literals don't escape, so "\\" is two real backslash characters. Every backslash
    ''' in the name is doubled. Passing Nothing for FileName throws on Replace.
    ''' </summary>
    Private Function FormatImageFileString(ByVal FileName As String, ByVal RelativePath As String) As String
        FileName = FileName.Replace("\", "\\")

        '' -- Add prefix backslash if not already there
        If Not FileName.StartsWith("\\") Then FileName = "\\" & FileName

        '' -- Include relative path if specified
        If Not String.IsNullOrEmpty(RelativePath) Then
            ' The relative path is prefixed as given and its own backslashes are not doubled.
            ' Example: "img\a.png" with RelativePath "pics" becomes "\\pics\\img\\a.png".
            FileName = "\\" & RelativePath & FileName
        End If
        Return FileName
    End Function

#End Region

End Class
