' Builds the cross-sectioned elevation drawing: it collects cross-section details from the chosen
' windows, moves each detail's parametric shapes into one column to the right of the windows, and
' labels them A, B, C in location order. When the section being drawn is number 100, it also adds
' connector lines, borders and even spacing. Within the main routine, dictionaries built once
' (detail to shapes, shape to owning window, detail to bounds) feed the later passes, and the
' rectangle left by each placed detail sets where the next one goes. Overridable hooks such as
' GetCrossSectionADPs, GetCrossSectionBorderMarginOffset and the section factories supply shapes
' and settings; the base versions return empty lists or fixed values. Other groups attach a
' window's applied image to a copy of its shape, recursing through sub units, and build slab-size
' dimension entries for stile-and-rail units in a window group.
Imports WeltaRia
Imports ZALDETIA.DataAccess
Imports ZALDETIA.Tuple
Imports ZALDETIA.Shape
Imports ZALDETIA.PointN
Imports System.Drawing
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports System.Drawing.Drawing2D
Imports ZALDETIA.TextMeasurement

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region " CROSS-SECTIONED ELEVATION DRAWING LOGIC "
    ''' <summary>
    ''' Runs in fixed passes: window bounds, detail gathering, an optional reset of elevation
    ''' containers, filtering by shapes, measuring, spacing, then placement and labelling. Shape
    ''' layers go to the owning windows' containers for ds or to CommonPC, and the label layer
    ''' always goes to CommonPC.
    ''' </summary>
    Public Overridable Sub StandardCrossSectionedElevationDrawingLogic(ByVal SourceWindows As AWindow(), _
                                                                       ByVal CommonPC As PrimeContainer, _
                                                                       ByVal ds As DrawingSection)
        ' Y grows upward here: the top is the largest StartY+Height and the bottom the smallest
        ' StartY, so each seed starts at the opposite extreme.
        Dim LeftMostScreenpoint As Single = Single.MaxValue
        Dim RightMostScreenpoint As Single = Single.MinValue
        Dim TopMostScreenpoint As Single = Single.MinValue
        Dim BottomMostScreenpoint As Single = Single.MaxValue

        'the bounds of the entire X-section
        For Each aWin As AWindow In SourceWindows
            If aWin.StartX < LeftMostScreenpoint Then LeftMostScreenpoint = aWin.StartX
            If aWin.StartY + aWin.Height > TopMostScreenpoint Then TopMostScreenpoint = aWin.StartY + aWin.Height
            If aWin.StartX + aWin.Width > RightMostScreenpoint Then RightMostScreenpoint = aWin.StartX + aWin.Width
            If aWin.StartY < BottomMostScreenpoint Then BottomMostScreenpoint = aWin.StartY
        Next
        ' Because top is given the larger Y, this rectangle's Height is negative (bottom minus
        ' top), which is why its height is taken with Math.Abs below; only Right and Height are
        ' used later.
        Dim WindowRect As RectangleF = RectangleF.FromLTRB(LeftMostScreenpoint, TopMostScreenpoint, _
                                                           RightMostScreenpoint, BottomMostScreenpoint)

        Dim CSDs As New List(Of CrossSectionDetail)

        'gather all cross section detail objects from all selected windows:
        For Each swin As AWindow In SourceWindows
            CSDs.AddRange(GetCrossSectionDetails(swin))
        Next

        ' Margin used for borders, label offsets and connector ends; 0.2 unless overridden.
        Dim technique_CSD_separator As Single = Convert.ToSingle(GetCrossSectionBorderMarginOffset())
        Dim translation As RectangleF = RectangleF.Empty
        ' 100 is the number from GetCrossSectionedElevationDrawingSection; any other section gets
        ' only the letter labels, with no connectors, borders or even spacing.
        Dim DrawAdditionalInfo As Boolean = (ds.DrawMeNumber = 100) 'standard PK cross-sectioned elevation draw
        Dim drawingColor As Color = Color.LightGreen

        ' Resets each window's and nested sub unit's elevation-section container to a copy of the
        ' layers in its main container, so the detail layers added later sit on top of the normal
        ' drawing rather than on earlier content.
        If DrawAdditionalInfo Then
            For Each tSourceWin As AWindow In SourceWindows
                For Each csWin As AWindow In GetAllWindowObjects(tSourceWin)
                    Dim tarPC As PrimeContainer = csWin.GetPC(GetCrossSectionedElevationDrawingSection)
                    If tarPC IsNot Nothing Then
                        tarPC.ClearPrimes()
                        For Each tLayer As LayerContainer In csWin.oPC.oLayers
                            tarPC.AddLayer(tLayer)
                        Next
                    End If
                Next
            Next
        End If

        ' Only one of these two layers ends up in CommonPC, chosen by DrawAdditionalInfo.
        Dim CartoucheAndDimensionLayer As New LayerContainer("Cross-Section Elevation Labels")
        Dim CartoucheOnlyLayer As New LayerContainer("Cross-Section Labels")
        CartoucheAndDimensionLayer.DrawOrder = 2000

        Dim filteredCSDs As New List(Of CrossSectionDetail)
        'ditch all cs details that lack components to draw
        Dim ADPToWinList As New Dictionary(Of AAdvacnedDrawingParametric, AWindow)
        ' Shapes are fetched once per detail even if several windows return the same detail, and
        ' GetCrossSectionADPs also records each shape's owning window in ADPToWinList. Details
        ' with no shapes are dropped, so with the base GetCrossSectionADPs nothing is placed.
        Dim CrossSectionDetailToADPDictionary As New Dictionary(Of CrossSectionDetail, List(Of AAdvacnedDrawingParametric))
        For Each CSD As CrossSectionDetail In CSDs
            If Not CrossSectionDetailToADPDictionary.ContainsKey(CSD) Then
                CrossSectionDetailToADPDictionary.Add(CSD, GetCrossSectionADPs(CSD, ADPToWinList))
            End If
            If CrossSectionDetailToADPDictionary(CSD).Count > 0 Then filteredCSDs.Add(CSD)
        Next

        Dim LabelCounter As Integer = 1

        ' tCSDs drives measuring and spacing, while SortedCSDs, ordered by
        ' CrossSectionDetailLocationComparer, fixes the letter order and the stacking order.
        Dim tCSDs As CrossSectionDetail() = GetUniqueCrossSectionDetails(filteredCSDs)

        Dim SortedCSDs As New List(Of CrossSectionDetail)(tCSDs)
        SortedCSDs.Sort(New CrossSectionDetailLocationComparer)

        ' Bounds are measured before any shape moves; these pre-move rectangles are what each
        ' detail is translated from.
        Dim Measurements As New Dictionary(Of CrossSectionDetail, RectangleF)
        For Each CSD As CrossSectionDetail In tCSDs
            Dim ADPs As List(Of AAdvacnedDrawingParametric) = CrossSectionDetailToADPDictionary(CSD)
            Measurements.Add(CSD, GetBounds(ADPs))
        Next CSD

        ' Vertical gap between stacked details. When the windows are taller than all details
        ' together by more than one unit per gap, the leftover height is shared evenly: window
        ' height 100 and details 30, 20 and 10 leave 40, and 3 details give 40 / 2 = 20 per gap.
        ' Otherwise the gap stays 1.
        Dim CSDSpacerValue As Single = 1
        If DrawAdditionalInfo Then
            Dim totalYSpacesNeeded As Single = 0
            For Each CSD As CrossSectionDetail In tCSDs
                ' GetBounds puts top above bottom, so each Height is negative; Math.Abs below
                ' turns the sum back into a size.
                totalYSpacesNeeded += (Measurements(CSD)).Height
            Next

            Dim availCSD_YSpace As Single = Math.Abs(WindowRect.Height) - Math.Abs(totalYSpacesNeeded)

            If availCSD_YSpace > tCSDs.Length - 1 Then
                CSDSpacerValue = availCSD_YSpace / (tCSDs.Length - 1)
            End If
        End If

        'form a sorted array of cross section detail objects
        For Each csd As CrossSectionDetail In SortedCSDs
            'Get the post-insertion reference point of the detection component.
            Dim ref_pt As PointD = csd.DetectionComponent.EndPoint

            'now to output information on those guys before moving him.
            csd.ID = ChrW(LabelCounter + Asc("A"c) - 1)

            Dim x As Single = 0
            Dim y As Single = 0

            Dim OldLeft As Single = 0
            Dim OldTop As Single = 0
            Dim OldRight As Single = 0
            Dim OldBottom As Single = 0

            Dim RectSizes As RectangleF = Measurements(csd)

            OldLeft = RectSizes.Left
            OldTop = RectSizes.Top
            OldRight = RectSizes.Right
            OldBottom = RectSizes.Bottom

            'have the x value be the old right value of the previous item and also 
            'add the width of the technique/cross-section separator:

            x = WindowRect.Right + 5.0

            Dim ADPs As List(Of AAdvacnedDrawingParametric) = CrossSectionDetailToADPDictionary(csd)

            If ADPs.Count > 0 Then
                ' Every detail gets the same x, 5 units right of the windows' right edge, so the
                ' details form one column; a negative x is moved further left by the detail's
                ' width.
                If x < 0 Then x -= (OldRight - OldLeft) 'ajd for negatives

                'we have to adjust the old left based on the out-going translations from the 
                'intial translation of each cross section detail.

                If translation <> RectangleF.Empty Then

                    For Each ADP As AAdvacnedDrawingParametric In ADPs
                        ' After the first detail, the bottom-left corner goes to translation.Top +
                        ' CSDSpacerValue because the OldBottom and translation.Bottom terms
                        ' cancel, so each detail sits one gap above the previous one. Example: a
                        ' first detail 10 high ends with bottom 0 and top 10; with a gap of 20,
                        ' the next bottom lands at 30.
                        ADP.Translate(New PointD(OldLeft, OldBottom), New PointD(x, OldBottom + _
                        (translation.Bottom - OldBottom) + (translation.Top - translation.Bottom) + CSDSpacerValue))
                    Next

                    ' The Old* bounds shift by the same deltas, so they describe the detail's new
                    ' position for the border, label and next translation.
                    Dim deltaX As Single = x - OldLeft
                    Dim deltaY As Single = (translation.Bottom - OldBottom) + (translation.Top - translation.Bottom) + CSDSpacerValue

                    OldBottom += deltaY
                    OldTop += deltaY
                    OldLeft += deltaX
                    OldRight += deltaX
                Else

                    'if this is the first translated guy, then the old left/top/right/bottom are simply the definations 
                    'for the bounds of all the windows.

                    For Each ADP As AAdvacnedDrawingParametric In ADPs
                        ' The first detail in sorted order has its bottom-left corner moved to (x,
                        ' 0).
                        ADP.Translate(New PointD(OldLeft, OldBottom), New PointD(x, 0))
                    Next

                    Dim deltaX As Single = x - OldLeft
                    Dim deltaY As Single = 0 - OldBottom

                    OldBottom += deltaY
                    OldTop += deltaY
                    OldLeft += deltaX
                    OldRight += deltaX
                End If

                'Dump the prime in X-section onto the common prime, this is done so that 
                'the final assembled X-section can be worked with as one cohesive unit. 
                'dump the prime
                For Each ADP As AAdvacnedDrawingParametric In ADPs
                    ' A shape's layers go to its owning window's container for ds when
                    ' GetCrossSectionADPs recorded an owner and that window returns a container;
                    ' otherwise they go to CommonPC.
                    Dim tPC As PrimeContainer = Nothing

                    If ADPToWinList.ContainsKey(ADP) Then
                        'dump the prims for the specific window
                        tPC = ADPToWinList(ADP).GetPC(ds)
                    End If

                    If Not IsNothing(tPC) Then
                        'dump these prims.
                        For Each lay In ADP.DrawMeLayers()
                            tPC.AddLayer(lay)
                        Next
                    Else
                        'just dump these prims in general.
                        For Each lay In ADP.DrawMeLayers()
                            CommonPC.AddLayer(lay)
                        Next
                    End If
                Next

                'Have the cross section separator be the new translation object
                translation = RectangleF.FromLTRB(OldLeft, OldTop, OldRight, OldBottom)

                'Connect the original component with the current one.
                'Also draw the label to the area to the right of the window
                'place the id that was given.
                If DrawAdditionalInfo Then
                    ' The detection component's first general prime is taken as a DrawLine and
                    ' recoloured; it marks where the detail came from.
                    If Not csd.DetectionComponent Is Nothing Then
                        Dim cspX As DrawLine = csd.DetectionComponent.GenerateGeneralPrimeList()(0)
                        cspX.LineColor = drawingColor
                        cspX.LineWidth = 0.3
                        CartoucheAndDimensionLayer.AddPrime(cspX)
                    End If

                    ' The letter sits two margins right of the moved detail and slightly below its
                    ' bottom edge, in red Arial at size 2.
                    Dim csdIDP As New DrawText(OldRight + technique_CSD_separator * 2.0F, _
                                               OldBottom - 0.8F, 2.0, Color.Red, csd.ID, "Arial")
                    csdIDP.ScaleSize = True
                    CartoucheAndDimensionLayer.AddPrime(csdIDP)

                    'add the border
                    Dim p As DrawLine = Nothing

                    Dim vc As New VectorComponent

                    ' The vector from the pre-move reference point to the detail's new bottom-left
                    ' corner picks the connector's end. An angle below π/2, or from 3π/2 up, ends
                    ' one margin left of the left edge. An angle from π/2 to below 3π/2 ends one
                    ' margin right of the right edge. Both end at the detail's mid-height.
                    vc.GenerateFromStartPointEndPoint(New PointD(ref_pt.X, ref_pt.Y), New PointD(OldLeft, OldBottom))

                    ' Halfway between bottom and top; for example, bottom 30 and top 40 give 35.
                    Dim heightOfLine As Single = ((OldTop - OldBottom) / 2) + OldBottom

                    If vc.Direction < (Math.PI / 2) Then
                        p = New DrawLine(ref_pt.X, ref_pt.Y, OldLeft - technique_CSD_separator, heightOfLine, 0.0, drawingColor)
                    ElseIf vc.Direction < Math.PI Then
                        p = New DrawLine(ref_pt.X, ref_pt.Y, OldRight + technique_CSD_separator, heightOfLine, 0.0, drawingColor)
                    ElseIf vc.Direction < (3 * Math.PI / 2) Then
                        p = New DrawLine(ref_pt.X, ref_pt.Y, OldRight + technique_CSD_separator, heightOfLine, 0.0, drawingColor)
                    Else
                        p = New DrawLine(ref_pt.X, ref_pt.Y, OldLeft - technique_CSD_separator, heightOfLine, 0.0, drawingColor)
                    End If

                    If Not p Is Nothing Then CartoucheAndDimensionLayer.AddPrime(p)

                    ' The border lies one margin outside the detail on every side, so its width
                    ' and height each grow by two margins.
                    CartoucheAndDimensionLayer.AddPrime(New DrawRectangle(OldLeft - technique_CSD_separator, _
                                                                          OldBottom - technique_CSD_separator, _
                                                                          OldRight - OldLeft + technique_CSD_separator * 2.0F, _
                                                                          OldTop - OldBottom + technique_CSD_separator * 2.0F, drawingColor))
                Else
                    ' Without the extra info, only the letter is drawn, at the same spot as above.
                    Dim Cartouche As New DrawText(OldRight + technique_CSD_separator * 2.0F, _
                                                  OldBottom - 0.8F, 2.0, Color.Red, csd.ID, "Arial")
                    Cartouche.ScaleSize = True
                    CartoucheOnlyLayer.AddPrime(Cartouche)
                End If
            End If
            ' The counter advances once per sorted detail, so ChrW(counter + Asc("A") - 1) gives A
            ' for the first, B for the second, and so on.
            LabelCounter += 1
        Next
        If DrawAdditionalInfo Then
            CommonPC.AddLayer(CartoucheAndDimensionLayer)
            ' TopOrder is set on CommonPC only when the connector layer is added.
            CommonPC.TopOrder = True
        Else
            CommonPC.AddLayer(CartoucheOnlyLayer)
        End If

    End Sub
    ''' <summary>
    ''' Returns the union of the shapes' StartX/StartY/Width/Height boxes, with top as the larger Y;
    ''' values are gathered in Double and narrowed to Single when the rectangle is built. A missing
    ''' or empty list returns a rectangle made from the extreme Single values instead of throwing.
    ''' </summary>
    Private Function GetBounds(ByVal ADPs As List(Of AAdvacnedDrawingParametric)) As RectangleF

        If ADPs Is Nothing OrElse ADPs.Count = 0 Then
            Return RectangleF.FromLTRB(Single.MinValue, Single.MaxValue, Single.MaxValue, Single.MinValue)
        End If
        Dim leftMost, bottomMost, rightMost, topMost As Double

        Dim ADP As AAdvacnedDrawingParametric = ADPs(0)
        leftMost = ADP.StartX
        topMost = ADP.StartY + ADP.Height
        rightMost = ADP.StartX + ADP.Width
        bottomMost = ADP.StartY

        For i As Integer = 1 To ADPs.Count - 1
            ADP = ADPs(i)
            If ADP.StartX < leftMost Then leftMost = ADP.StartX
            If ADP.StartY < bottomMost Then bottomMost = ADP.StartY
            If (ADP.StartX + ADP.Width) > rightMost Then rightMost = ADP.StartX + ADP.Width
            If (ADP.StartY + ADP.Height) > topMost Then topMost = ADP.StartY + ADP.Height
        Next

        Return RectangleF.FromLTRB(leftMost, topMost, rightMost, bottomMost)

    End Function
    ''' <summary>
    ''' Copies a WindowList into an array of the same length and order; an empty list gives an empty
    ''' array.
    ''' </summary>
    Private Function WindowListToArray(ByVal Windows As WeltaRia.WindowList) As AWindow()
        Dim tWins(Windows.Count - 1) As AWindow
        For iWin As Integer = 0 To Windows.Count - 1
            tWins(iWin) = Windows(iWin)
        Next
        Return tWins
    End Function
    ''' <summary>
    ''' Section number 100 is what the elevation routine compares DrawMeNumber against to turn on
    ''' connectors, borders and spacing.
    ''' </summary>
    Public Overridable Function GetCrossSectionedElevationDrawingSection() As WeltaRia.DrawingSection
        Return New WeltaRia.DrawingSection(100, "Cross-Sectioned Elevation", , , , , True)
    End Function
#End Region

#Region " CROSS-SECTIONAL DRAWING LOGIC "
    ''' <summary>
    ''' Section 101; the elevation routine does not test this number.
    ''' </summary>
    Public Overridable Function GetCrossSectionDrawingSection() As WeltaRia.DrawingSection
        Return New WeltaRia.DrawingSection(101, "Cross-Sectional Drawings", , , , , True)
    End Function
#End Region

#Region " CROSS-SECTION HELPER FUNCTIONS "


    Public Overridable Function GetCrossSectionBorderMarginOffset() As Double
        Return 0.2
    End Function
    ''' <summary>
    ''' The base version supplies no shapes, so every detail is filtered out. Overrides return the
    ''' detail's shapes and add each shape's owning window to ADPToWindowList, which decides which
    ''' container receives its layers.
    ''' </summary>
    Public Overridable Function GetCrossSectionADPs(ByVal SourceDetail As CrossSectionDetail, _
                                       ByRef ADPToWindowList As Dictionary(Of AAdvacnedDrawingParametric, AWindow)) As List(Of AAdvacnedDrawingParametric)
        Return New List(Of AAdvacnedDrawingParametric)
    End Function
    ''' <summary>
    ''' Pre-order walk: the window itself, then each sub unit's whole tree in turn.
    ''' </summary>
    Private Function GetAllWindowObjects(ByVal SourceWindow As AWindow) As WindowList
        Dim rWindows As New WindowList
        rWindows.Add(SourceWindow)
        For Each tUnit As AWindow In SourceWindow.SubUnits
            rWindows.AddRange(GetAllWindowObjects(tUnit))
        Next
        Return rWindows
    End Function

#End Region

#Region " ASSIGNED PRODUCT IMAGE DRAWING LOGIC "
    ''' <summary>
    ''' Each overload needs an applied image and the matching ShouldDrawAssignedImage hook, which
    ''' returns True in this class.
    ''' </summary>
    Public Function CanDrawAssignedImage(ByVal SourceWindow As AWindow) As Boolean
        If SourceWindow.AppliedImage IsNot Nothing Then
            If ShouldDrawAssignedImage(SourceWindow) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Function CanDrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer) As Boolean
        If SourceWindow.AppliedImage IsNot Nothing Then
            If ShouldDrawAssignedImage(SourceWindow, DrawSection) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Function CanDrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection) As Boolean
        If SourceWindow.AppliedImage IsNot Nothing Then
            If ShouldDrawAssignedImage(SourceWindow, DrawSection) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Hooks that let derived classes veto the applied image per window or section; each returns
    ''' True here.
    ''' </summary>
    Protected Overridable Function ShouldDrawAssignedImage(ByVal SourceWindow As AWindow) As Boolean
        Return True
    End Function
    Protected Overridable Function ShouldDrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer) As Boolean
        Return True
    End Function
    Protected Overridable Function ShouldDrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Overloads without ProcessSubUnits include sub units.
    ''' </summary>
    Protected Sub DrawAssignedImage(ByVal SourceWindow As AWindow)
        DrawAssignedImage(SourceWindow, True)
    End Sub
    Protected Sub DrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer)
        DrawAssignedImage(SourceWindow, DrawSection, True)
    End Sub
    Protected Sub DrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection)
        DrawAssignedImage(SourceWindow, DrawSection, True)
    End Sub
    ''' <summary>
    ''' Sub units are visited whether or not this window's image was drawn, and the same flag is
    ''' passed down.
    ''' </summary>
    Protected Sub DrawAssignedImage(ByVal SourceWindow As AWindow, ByVal ProcessSubUnits As Boolean)
        If CanDrawAssignedImage(SourceWindow) Then
            Dim tLayers As New ArrayList
            If GetAppliedImagePrimes(SourceWindow, tLayers) Then AddLayersToPrimeContainer(tLayers, SourceWindow.oPC)
        End If
        If ProcessSubUnits Then
            For Each sw As AWindow In SourceWindow.SubUnits
                DrawAssignedImage(sw, ProcessSubUnits)
            Next
        End If
    End Sub
    ''' <summary>
    ''' This overload tests the integer section but still adds layers to the window's main
    ''' container, oPC.
    ''' </summary>
    Protected Sub DrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As Integer, ByVal ProcessSubUnits As Boolean)
        If CanDrawAssignedImage(SourceWindow, DrawSection) Then
            Dim tLayers As New ArrayList
            If GetAppliedImagePrimes(SourceWindow, tLayers) Then AddLayersToPrimeContainer(tLayers, SourceWindow.oPC)
        End If
        If ProcessSubUnits Then
            For Each sw As AWindow In SourceWindow.SubUnits
                DrawAssignedImage(sw, DrawSection, ProcessSubUnits)
            Next
        End If
    End Sub
    ''' <summary>
    ''' This overload puts the layers in the window's container for DrawSection, which
    ''' AddLayersToPrimeContainer skips if it is Nothing.
    ''' </summary>
    Protected Sub DrawAssignedImage(ByVal SourceWindow As AWindow, ByVal DrawSection As DrawingSection, ByVal ProcessSubUnits As Boolean)
        If CanDrawAssignedImage(SourceWindow, DrawSection) Then
            Dim tLayers As New ArrayList
            If GetAppliedImagePrimes(SourceWindow, tLayers) Then AddLayersToPrimeContainer(tLayers, SourceWindow.GetPC(DrawSection))
        End If
        If ProcessSubUnits Then
            For Each sw As AWindow In SourceWindow.SubUnits
                DrawAssignedImage(sw, DrawSection, ProcessSubUnits)
            Next
        End If
    End Sub
    Private Sub AddLayersToPrimeContainer(ByVal SourceLayers As ArrayList, ByVal TargetContainer As PrimeContainer)
        ' A window may have no container for a section, so a Nothing target is ignored.
        If TargetContainer Is Nothing Then Exit Sub
        For Each tLayer In SourceLayers
            TargetContainer.AddLayer(tLayer)
        Next
    End Sub
    Private Function GetAppliedImagePrimes(ByVal SourceWindow As AWindow, ByVal FoundLayers As ArrayList) As Boolean
        ' Builds a temporary shape bound to the window, on an "Applied Image" layer with draw
        ' order 9999. It copies the window's existing shape when there is one, or recomputes from
        ' the window otherwise.
        Dim tSP As New GeneralShapeParametric
        tSP.AssignedWindow = SourceWindow
        tSP.DrawingSettings.LayerName = "Applied Image"
        tSP.DrawOrder = 9999

        If SourceWindow.ADP IsNot Nothing Then
            tSP.SimpleCopyFromExisting(SourceWindow.ADP)
        Else
            tSP.SyncFromAssigned()
            tSP.Recalculate()
        End If

        ' Only the first DrawRegion found gets the image and its serialize flag, and both loops
        ' stop there. Layers are handed back only when such a region exists, and the return value
        ' tells callers whether anything was added.
        Dim tLayers As ArrayList = tSP.DrawMeLayers()
        Dim HasImage As Boolean = False
        For Each tLayer As LayerContainer In tLayers
            For Each tPrime As ADrawItems In tLayer.oPrimes
                If TypeOf tPrime Is DrawRegion Then
                    HasImage = True
                    CType(tPrime, DrawRegion).SerializeAppliedImage = True
                    CType(tPrime, DrawRegion).AppliedImage = SourceWindow.AppliedImage
                End If
                If HasImage Then Exit For
            Next
            If HasImage Then Exit For
        Next
        If HasImage Then FoundLayers.AddRange(tLayers)
        Return HasImage
    End Function
#End Region

#Region " SHARED DETAIL DRAWING FUNCTIONS "
    ''' <summary>
    ''' The base version returns an empty section list.
    ''' </summary>
    Public Overridable Function GetDetailDrawings(ByVal SourceWindow As AWindow) _
            As WeltaRia.DrawingSectionList
        Dim rList As New WeltaRia.DrawingSectionList
        Return rList
    End Function
    ''' <summary>
    ''' A window outside any group yields no entries. Otherwise the overload processes every window
    ''' in the group, and entries whose unit is a Bay product type are removed.
    ''' </summary>
    Private Function GetDimensionDetailInfo(ByVal sourceWindow As WeltaRia.AWindow) As IList(Of DimensionDetailSectionInfo)
        If sourceWindow.GetWindowGroup() Is Nothing Then
            Return New List(Of DimensionDetailSectionInfo)
        End If
        Dim allWindows = GetDimensionDetailInfo(sourceWindow.GetWindowGroup().GetAllWindows())
        Return allWindows.Where(Function(s) s.Unit.ProductType <> ProductTypes.Bay).ToList()
    End Function

    ''' <summary>
    ''' Collects every sub unit of each stile-and-rail window in list order, then makes one
    ''' dimension entry per collected sub unit.
    ''' </summary>
    Protected Overridable Function GetDimensionDetailInfo(ByVal windowGroupWindows As WeltaRia.WindowList) As IList(Of DimensionDetailSectionInfo)

        Dim dimensionDetailInfo As New List(Of DimensionDetailSectionInfo)

        ' I don't use Detail Sections.  I gather all the windows that will have sizes displayed and create a detailsection out of it
        Dim windowsWithSlabSize As New List(Of AWindow)

        'Add all the windows with slab sizes
        For Each win As AWindow In windowGroupWindows
            If win.ProductType.IsStileAndRail() Then
                For Each subUnit As AWindow In GetAllSubUnits(win, SubUnitTypes.AllSubUnits)
                    windowsWithSlabSize.Add(subUnit)
                Next
            End If
        Next

        ' A single sub unit gets section 200 and message 201 ("Slab Size"). Several get sections
        ' 200, 201, and so on, with 1-based text from message 202 ("Slab {0} Size"); for example,
        ' three give sections 200 to 202 labelled Slab 1 to Slab 3. None gives an empty list.
        If windowsWithSlabSize.Count = 1 Then
            dimensionDetailInfo.Add(New DimensionDetailSectionInfo(windowsWithSlabSize(0), 200, DataAccess.GetStandardPKMessageTranslation(201, "Slab Size")))
        Else
            For windowIndex = 0 To windowsWithSlabSize.Count - 1
                dimensionDetailInfo.Add(New DimensionDetailSectionInfo(windowsWithSlabSize(windowIndex), 200 + windowIndex, String.Format(DataAccess.GetStandardPKMessageTranslation(202, "Slab {0} Size"), windowIndex + 1)))
            Next
        End If

        Return dimensionDetailInfo

    End Function

#End Region

End Class
