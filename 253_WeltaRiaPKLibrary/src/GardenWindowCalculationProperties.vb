Imports System.Math
Imports System.Convert

Public Class GardenWindowCalculationProperties
    ' These variables govern the overall bay bow window set
    Private iNumberWide As Integer
    Private iNumberWideTransom As Integer
    Private dOverallFrameWidth As Double
    Private dOverallFrameHeight As Double
    Private dOverallFlankerWidth As Double
    Private dGardenWindowSlope As Double

    ' These variables govern Top Transom window characteristics
    Private dFlankerUnitsFrameWidth As Double
    Private dFlankerUnitsFrameHeight As Double
    Private dFlankerShortSideHeight As Double
    Private dCenterUnitsFrameWidth() As Double
    Private dCenterUnitsFrameHeight As Double

    ' Transom Center Unit dimensions
    Private dTransomCenterUnitFrameHeight As Double
    Private dTransomCenterUnitFrameWidth() As Double

    Private gwWindowset As AWindowset

    ' Array of standard locations that aren't in the transom units
    Private listTopLocations As New List(Of StandardWindowLocations)
    ' Array of standard locations that aren't in the center units
    Private listCenterLocations As New List(Of StandardWindowLocations)

    Public Sub New()
    End Sub

    Public Sub New(ByVal SourceWindowset As AWindowset)
        Me.New()

        gwWindowset = SourceWindowset

        ' Initialize the array of center locations if it doesn't exist yet
        If listCenterLocations.Count = 0 Then
            listCenterLocations.Add(StandardWindowLocations.Center)
            listCenterLocations.Add(StandardWindowLocations.LeftCenter)
            listCenterLocations.Add(StandardWindowLocations.RightCenter)
        End If

        ' Initialize the array of top locations if it doesn't exist yet
        If listTopLocations.Count = 0 Then listTopLocations.Add(StandardWindowLocations.TransomCenter)

        Dim OptionsForGardenWindows As New GardenWindowCalculationOptions

        ' Set the recalculation options for the garden windows
        If SourceWindowset.GrowSize = True Then
            OptionsForGardenWindows.KeepGrowStatus = KeepGrowOptions.EnforceGrowSize
        Else
            OptionsForGardenWindows.KeepGrowStatus = KeepGrowOptions.NoGrowSize
        End If

        ' Get the number of units wide
        iNumberWide = SourceWindowset.NumberWide

        ' Get the number of units wide for the Transom
        iNumberWideTransom = SourceWindowset.Windows.Count - iNumberWide

        ' Get the garden window slope
        dGardenWindowSlope = SourceWindowset.Dimensions.GetDimensionValue("Garden Window Slope")

        ' Get the overall flanker width
        dOverallFlankerWidth = SourceWindowset.Dimensions.GetDimensionValue("Garden Window Flanker Width")

        ' get the overall frame width
        dOverallFrameWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")

        ' Get the overall frame height
        dOverallFrameHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")

        ' Re-dim the center unit frames
        ReDim dCenterUnitsFrameWidth(iNumberWide - 3)

        ' Re-dim the transom center unit frames
        ReDim dTransomCenterUnitFrameWidth(iNumberWideTransom - 1)

        ' Get the center unit frames widths
        Dim iFrameIndex As Integer = 0
        Dim iTransomFrameIndex As Integer = 0
        For Each CurrentWindow As Window In SourceWindowset.Windows
            Select Case CurrentWindow.WindowLocation
                Case StandardWindowLocations.Left
                    ' We hit a flanker unit,so grab dimension
                    dFlankerUnitsFrameWidth = CurrentWindow.Dimensions.GetDimensionValue("Frame Width")
                    dFlankerUnitsFrameHeight = CurrentWindow.Dimensions.GetDimensionValue("Frame Height")
                    dFlankerShortSideHeight = CurrentWindow.Dimensions.GetDimensionValue("Frame Short Side")

                Case StandardWindowLocations.Center, StandardWindowLocations.LeftCenter, StandardWindowLocations.RightCenter
                    ' the window at this location is a center window, so get its dimensions

                    dCenterUnitsFrameWidth(iFrameIndex) = CurrentWindow.Dimensions.GetDimensionValue("Frame Width")

                    ' All center units share one height; the last center window read sets it.
                    dCenterUnitsFrameHeight = CurrentWindow.Dimensions.GetDimensionValue("Frame Height")

                    iFrameIndex += 1

                Case StandardWindowLocations.TransomCenter
                    ' The window is in the center of the transom
                    dTransomCenterUnitFrameWidth(iTransomFrameIndex) = CurrentWindow.Dimensions.GetDimensionValue("Frame Width")

                    dTransomCenterUnitFrameHeight = CurrentWindow.Dimensions.GetDimensionValue("Frame Height")

                    ' increment the index
                    iTransomFrameIndex += 1
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Writes the cached values back to the windowset, narrowing each one to Single. The center and
    ''' transom counts in Windows must match the array lengths, or the index runs past the end.
    ''' </summary>
    Public Sub ApplyPropertiesToWindowset(ByVal SourceWindowset As AWindowset)
        ' Set the overall frame width/height
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", ToSingle(dOverallFrameWidth))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", ToSingle(dOverallFrameHeight))
        SourceWindowset.Dimensions.SetDimensionValue("Garden Window Slope", ToSingle(dGardenWindowSlope))
        SourceWindowset.Dimensions.SetDimensionValue("Garden Window Flanker Width", ToSingle(dOverallFlankerWidth))
        Dim iUnitIndex As Integer = 0
        Dim iTransomUnitIndex As Integer = 0
        For Each CurrentWindow As Window In SourceWindowset.Windows
            ' Set the window frame dimensions
            Select Case CurrentWindow.WindowLocation
                Case StandardWindowLocations.Right, StandardWindowLocations.Left
                    ' We hit a flanker unit, so set the flanker unit parameters
                    CurrentWindow.Dimensions.SetDimensionValue("Frame Width", ToSingle(dOverallFlankerWidth))
                    CurrentWindow.Dimensions.SetDimensionValue("Frame Height", ToSingle(dFlankerUnitsFrameHeight))
                    CurrentWindow.Dimensions.SetDimensionValue("Frame Short Side", ToSingle(dFlankerShortSideHeight))

                Case StandardWindowLocations.Center, StandardWindowLocations.LeftCenter, StandardWindowLocations.RightCenter
                    ' the window at this location is a center window, so apply its dimensions

                    CurrentWindow.Dimensions.SetDimensionValue("Frame Width", ToSingle(dCenterUnitsFrameWidth(iUnitIndex)))
                    ' Set the frame height
                    CurrentWindow.Dimensions.SetDimensionValue("Frame Height", ToSingle(dCenterUnitsFrameHeight))

                    iUnitIndex += 1

                Case StandardWindowLocations.TransomCenter
                    ' We hit a top transom center unit
                    CurrentWindow.Dimensions.SetDimensionValue("Frame Width", ToSingle(dTransomCenterUnitFrameWidth(iTransomUnitIndex)))
                    CurrentWindow.Dimensions.SetDimensionValue("Frame Height", ToSingle(dTransomCenterUnitFrameHeight))
                    iTransomUnitIndex += 1
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Updates the values that depend on ModifiedProperty. A property with no matching Case, such
    ''' as NumberWide or GardenWindowSlope, runs only the shared height recalculation at the end.
    ''' </summary>
    Private Sub RecalculateProperties(ByVal ModifiedProperty As StandardGardenWindowProperties)
        ' Garden Window Recalculations
        Dim dFrameWidthCos As Double = GetCosineOfGardenSlope()
        Dim dFrameWidthTan As Double = GetTangentOfGardenSlope()
        Select Case ModifiedProperty
            Case StandardGardenWindowProperties.OverallWidth
                ' We change the Overall width, so correct all the frame width values
                ' Change each center unit frame width
                Dim aw, mw, teta, tutfw As Double
                ' For the center units, the GW overall width is the overall width minus the center mulls
                aw = dOverallFrameWidth
                ' For the transom, the GW overall width is the overall width minus the center mulls
                tutfw = dOverallFrameWidth
                ' Get total mull width for the center units
                mw = SharedLibrary.BayBowGWHelpers.GetMullWidthByLocation(gwWindowset, listCenterLocations)
                ' Get total mull width for the transom
                teta = SharedLibrary.BayBowGWHelpers.GetMullWidthByLocation(gwWindowset, listTopLocations)

                ' Now we get the GW overall irregular bay windows width by subtracting the mulls from the overall width
                aw -= mw
                ' Now we get the GW overall transom irregular bay windows width by subtracting the mulls from the overall width
                tutfw -= teta

                ' now get the width for each center unit
                Dim ilp As Integer = 0
                For ilp = 0 To UBound(dCenterUnitsFrameWidth)
                    ' Every center unit gets an equal share of the width left after the mulls.
                    ' Example: overall 100, mulls totalling 4 and three units give 32 each.
                    dCenterUnitsFrameWidth(ilp) = aw / (UBound(dCenterUnitsFrameWidth) + 1)
                Next

                ' now the width for each center unit in the transom
                For ilp = 0 To UBound(dTransomCenterUnitFrameWidth)
                    ' The transom units are split the same way, using the mull width at the
                    ' transom locations.
                    dTransomCenterUnitFrameWidth(ilp) = tutfw / (UBound(dTransomCenterUnitFrameWidth) + 1)
                Next

            Case StandardGardenWindowProperties.TotalUnitWidth
                ' We changed the Center overall unit width, so correct the overall width
                ' First get the total width of the mulls on the center units
                Dim mw, tuw As Double
                Dim ilp As Integer
                mw = SharedLibrary.BayBowGWHelpers.GetMullWidthByLocation(gwWindowset, listCenterLocations)
                ' then get the overall center units width
                tuw = SharedLibrary.BayBowGWHelpers.GetWidthByLocation(gwWindowset, listCenterLocations)

                ' for all the center units, add the extra width to each unit
                For ilp = 0 To UBound(dCenterUnitsFrameWidth)
                    dCenterUnitsFrameWidth(ilp) = (tuw - mw) / (UBound(dCenterUnitsFrameWidth) + 1)
                Next

                ' for the overall width, add the units width and mull width
                dOverallFrameWidth = tuw

            Case StandardGardenWindowProperties.TotalTransomCenterUnitWidth
                ' We changed the Center overall unit transom width, so correct the overall width
                ' For the center units, the GW overall width is the overall width
                ' Get the width of the GW center units
                Dim mw, tuw As Double
                Dim ilp As Integer
                tuw = SharedLibrary.BayBowGWHelpers.GetWidthByLocation(gwWindowset, listCenterLocations)
                mw = SharedLibrary.BayBowGWHelpers.GetMullWidthByLocation(gwWindowset, listTopLocations)

                ' for all the center units, add the extra width to each unit
                For ilp = 0 To UBound(dTransomCenterUnitFrameWidth)
                    dTransomCenterUnitFrameWidth(ilp) += ((tuw - mw) / (UBound(dTransomCenterUnitFrameWidth) + 1))
                Next

                ' for the overall width, add the units width and mull width
                dOverallFrameWidth = tuw

            Case StandardGardenWindowProperties.OverallHeight
                ' We changed the overall height, so correct the flanker unit height
                dFlankerUnitsFrameHeight = dOverallFrameHeight
                ' A zero cosine or zero flanker width leaves the transom height unchanged.
                If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)
                If dFrameWidthTan > 0 And dFlankerUnitsFrameWidth > 0 And dFlankerUnitsFrameHeight > 0 Then
                    dFlankerShortSideHeight = dFlankerUnitsFrameHeight - (dFlankerUnitsFrameWidth * dFrameWidthTan)
                    dCenterUnitsFrameHeight = dFlankerShortSideHeight
                End If

            Case StandardGardenWindowProperties.SlantedUnitAndFlankerHeight
                ' We changed the Slanted Unit and flanker unit height, so correct the overall height
                dOverallFrameHeight = dFlankerUnitsFrameHeight
                If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)
                If dFrameWidthTan > 0 And dFlankerUnitsFrameWidth > 0 And dFlankerUnitsFrameHeight > 0 Then
                    dFlankerShortSideHeight = dFlankerUnitsFrameHeight - (dFlankerUnitsFrameWidth * dFrameWidthTan)
                    dCenterUnitsFrameHeight = dFlankerShortSideHeight
                End If

            Case StandardGardenWindowProperties.FlankerUnitWidth
                ' We changed the flanker width, so correct the center width
                dOverallFlankerWidth = dFlankerUnitsFrameWidth
                If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)
                If dFrameWidthTan > 0 And dFlankerShortSideHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
                    ' This is the reverse of the short-side rule: the full flanker height equals
                    ' the rise plus the short side, and it becomes the overall height.
                    dFlankerUnitsFrameHeight = (dFlankerUnitsFrameWidth * dFrameWidthTan) + dFlankerShortSideHeight
                    dOverallFrameHeight = dFlankerUnitsFrameHeight
                End If

            Case StandardGardenWindowProperties.OverallFlankerWidth
                ' We changed the width, so correct both flanker and center width
                dFlankerUnitsFrameWidth = dOverallFlankerWidth
                If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)
                If dFrameWidthTan > 0 And dFlankerShortSideHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
                    dFlankerUnitsFrameHeight = (dFlankerUnitsFrameWidth * dFrameWidthTan) + dFlankerShortSideHeight
                    dOverallFrameHeight = dFlankerUnitsFrameHeight
                End If

            Case StandardGardenWindowProperties.CenterUnitFrameHeight
                ' We changed the center unit height, so correct both flanker shortside height and center width
                dFlankerShortSideHeight = dCenterUnitsFrameHeight

                If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)
                If dFrameWidthTan > 0 And dFlankerShortSideHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
                    dFlankerUnitsFrameHeight = (dFlankerUnitsFrameWidth * dFrameWidthTan) + dFlankerShortSideHeight
                    dOverallFrameHeight = dFlankerUnitsFrameHeight
                End If

            Case StandardGardenWindowProperties.FlankerUnitFrameShortSide
                ' We changed the flanker short side, so correct the center unit height
                dCenterUnitsFrameHeight = dFlankerShortSideHeight

                If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)
                If dFrameWidthTan > 0 And dFlankerShortSideHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
                    dFlankerUnitsFrameHeight = (dFlankerUnitsFrameWidth * dFrameWidthTan) + dFlankerShortSideHeight
                    dOverallFrameHeight = dFlankerUnitsFrameHeight
                End If
        End Select

        ' Recalculate the transom center unit frame height
        If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 Then dTransomCenterUnitFrameHeight = (dFlankerUnitsFrameWidth / dFrameWidthCos)

        If dFrameWidthTan > 0 And dFlankerUnitsFrameHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
            ' The short side drops by the slope's rise over the flanker width. Example: height 40,
            ' width 10 and tangent 1 give 30. The center units share this height.
            dFlankerShortSideHeight = dFlankerUnitsFrameHeight - (dFrameWidthTan * dFlankerUnitsFrameWidth)
            dCenterUnitsFrameHeight = dFlankerShortSideHeight
        End If

        ' Redo the transom center unit frame height to minus the mull height
        If dFrameWidthCos > 0 And dFlankerUnitsFrameWidth > 0 And dTransomCenterUnitFrameHeight > 0 Then dTransomCenterUnitFrameHeight = dTransomCenterUnitFrameHeight - Me.GetHorizontalMullHeight()
    End Sub

    Private Function GetCosineOfGardenSlope() As Double
        ' If we can, get it from the slope.
        If dGardenWindowSlope > 0 And dFlankerUnitsFrameWidth > 0 Then
            ' The stored slope is in degrees and takes precedence over the flanker geometry. It is
            ' used only when a flanker width is also known.
            Return Cos(SharedLibrary.MathHelpers.ConvertDegreesToRadians(dGardenWindowSlope))
        ElseIf dFlankerUnitsFrameHeight > 0 And dFlankerShortSideHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
            ' If not, get it from the flanker dimensions.
            Dim halphaRad As Double
            ' Angle comes from the rise over the flanker width. Example: height 40, short side 30,
            ' width 10 gives Atan(1), which is 45 degrees.
            halphaRad = Atan((dFlankerUnitsFrameHeight - dFlankerShortSideHeight) / dFlankerUnitsFrameWidth)
            Return Cos(halphaRad)
        Else
            ' A return of 0 means the slope cannot be worked out. Every caller tests for a value
            ' greater than 0 before dividing or multiplying by it.
            Return 0
        End If
    End Function
    Private Function GetTangentOfGardenSlope() As Double
        ' If we can, get it from the slope.
        If dGardenWindowSlope > 0 And dFlankerUnitsFrameWidth > 0 Then
            Return Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(dGardenWindowSlope))
        ElseIf dFlankerUnitsFrameHeight > 0 And dFlankerShortSideHeight > 0 And dFlankerUnitsFrameWidth > 0 Then
            ' If not, get it from the flanker dimensions.
            Dim halphaRad As Double
            halphaRad = Atan((dFlankerUnitsFrameHeight - dFlankerShortSideHeight) / dFlankerUnitsFrameWidth)
            Return Tan(halphaRad)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the bottom mull height of the first transom center unit whose mull height is above
    ''' 0. If there is none, it returns the last height read, or 0 when no transom center unit has a
    ''' bottom mull.
    ''' </summary>
    Private Function GetHorizontalMullHeight() As Double
        Dim hheight As Single = 0
        For Each CurrentWindow As AWindow In gwWindowset.Windows
            Select Case CurrentWindow.WindowLocation
                Case StandardWindowLocations.TransomCenter
                    If Not CurrentWindow.BottomMull Is Nothing Then
                        hheight = CurrentWindow.BottomMull.Height
                        If hheight > 0 Then Return hheight
                    End If
            End Select
        Next
        Return hheight
    End Function

    ''' <summary>
    ''' This matches the length of the center width array built in the constructor.
    ''' </summary>
    Public ReadOnly Property CenterUnitCount() As Integer
        Get
            ' The center units are all of the units minus the two flanker units
            Return Me.NumberWide - 2
        End Get
    End Property

    Public ReadOnly Property TransomUnitCount() As Integer
        Get
            ' The transom units are all of the units beyond the number wide
            Return iNumberWideTransom
        End Get
    End Property
    Public Property NumberWide() As Integer
        Get
            Return iNumberWide
        End Get
        Set(ByVal Value As Integer)
            ' The width arrays keep their current lengths here.
            iNumberWide = Value
            Me.RecalculateProperties(StandardGardenWindowProperties.NumberWide)
        End Set
    End Property

    Public Property OverallFrameWidth() As Double
        Get
            Return dOverallFrameWidth
        End Get
        Set(ByVal Value As Double)
            dOverallFrameWidth = Value
            Me.RecalculateProperties(StandardGardenWindowProperties.OverallWidth)
        End Set
    End Property

    Public Property OverallFrameHeight() As Double
        Get
            Return dOverallFrameHeight
        End Get
        Set(ByVal Value As Double)
            dOverallFrameHeight = Value
            Me.RecalculateProperties(StandardGardenWindowProperties.OverallHeight)
        End Set
    End Property

    Public Property FlankerUnitsFrameWidth() As Double
        Get
            Return dFlankerUnitsFrameWidth
        End Get
        Set(ByVal Value As Double)
            dFlankerUnitsFrameWidth = Value
            Me.RecalculateProperties(StandardGardenWindowProperties.FlankerUnitWidth)
        End Set
    End Property

    Public Property FlankerUnitsFrameHeight() As Double
        Get
            Return dFlankerUnitsFrameHeight
        End Get
        Set(ByVal Value As Double)
            ' No recalculation runs, so the values that depend on this one stay unchanged until
            ' another setter triggers one.
            dFlankerUnitsFrameHeight = Value
        End Set
    End Property

    Public Property FlankerUnitsFrameShortSide() As Double
        Get
            Return dFlankerShortSideHeight
        End Get
        Set(ByVal Value As Double)
            ' No recalculation runs. The center unit height is not synced to this value here.
            dFlankerShortSideHeight = Value
        End Set
    End Property

    Public Property CenterUnitFrameWidth() As Double()
        Get
            ' Returns the stored array itself, so changing its elements changes this object's
            ' widths directly.
            Return dCenterUnitsFrameWidth
        End Get
        Set(ByVal Value As Double())
            ' The array is stored as given. Its length must still match the number of center
            ' windows when the widths are applied.
            dCenterUnitsFrameWidth = Value
        End Set
    End Property

    Public Property CenterUnitFrameHeight() As Double
        Get
            Return dCenterUnitsFrameHeight
        End Get
        Set(ByVal Value As Double)
            ' No recalculation runs, so the flanker short side is not updated from this value.
            dCenterUnitsFrameHeight = Value
        End Set
    End Property

    Public Property TransomCenterUnitFrameWidth() As Double()
        Get
            ' Returns the stored array itself, not a copy.
            Return dTransomCenterUnitFrameWidth
        End Get
        Set(ByVal Value As Double())
            dTransomCenterUnitFrameWidth = Value
        End Set
    End Property

    Public Property TransomCenterUnitFrameHeight() As Double
        Get
            Return dTransomCenterUnitFrameHeight
        End Get
        Set(ByVal Value As Double)
            ' The next recalculation overwrites this value whenever the cosine and the flanker
            ' width are both above 0.
            dTransomCenterUnitFrameHeight = Value
        End Set
    End Property

    Public Property GardenWindowSlope() As Double
        Get
            Return dGardenWindowSlope
        End Get
        Set(ByVal Value As Double)
            ' The new slope only takes effect through GetCosineOfGardenSlope and
            ' GetTangentOfGardenSlope when a flanker width is above 0.
            dGardenWindowSlope = Value
            Me.RecalculateProperties(StandardGardenWindowProperties.GardenWindowSlope)
        End Set
    End Property

    Public Property GardenWindowSet() As AWindowset
        Get
            Return gwWindowset
        End Get
        Set(ByVal Value As AWindowset)
            ' GetHorizontalMullHeight and the mull width lookups read from this windowset, so it
            ' must be set before any recalculating setter is called.
            gwWindowset = Value
        End Set
    End Property

    End Class
