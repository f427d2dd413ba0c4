' Holds dimension logic shared between products, as a partial class built on VSAPKLibrary. It
' covers converting frame sizes when the tip-to-tip measurement type changes, hooking handlers to
' EdsSystemAdp events, computing and showing sash splits, and building calculation-property
' objects for bay, bow, garden and sky wall windowsets. AddAdpDimensionLogicHandlers must be
' called on an adp before its CalculateTipToTip and RequestTipToTipSettings events reach this
' class; those handlers then work on the adp's assigned windowset. Each Calculate*Dimensions
' overload creates a fresh properties object from the windowset and copies the value of the one
' changed dimension into the matching property before returning it.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.DrawingParameters
Imports WeltaRia.PopupLibrary

Partial Public Class NonCS_DimensionLogic : Inherits VSAPKLibrary


#Region "Tip To Tip Methods"

    ''' <summary>
    ''' Converts the overall frame size when the tip-to-tip type answer changes. The old type's
    ''' offsets are added to the windowset size to get the tip-to-tip size, and the new type's
    ''' offsets are then subtracted. Example: Width 36 with old offsets of 1 per side gives 38; new
    ''' offsets of 2 per side then give an Overall Frame Width of 34.
    ''' </summary>
    Private Sub CalcWindowsetFromTipToTip(ByVal Windowset As AWindowset, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension)
        ' Does nothing unless the changed dimension is the measurement-type selector and its
        ' answer really differs from the old one.
        If (NewDimension.BackendName = "TipToTip Measurement Type") AndAlso (NewDimension.CurrentAnswerBackendName <> OldDimension.CurrentAnswerBackendName) Then

            ' When the windowset's GrowSize is set, the method leaves every dimension as it is.
            If Windowset.GrowSize Then
                Exit Sub
            End If

            Dim NewTipToTip As TipToTipTypes
            Dim OldTipToTip As TipToTipTypes
            ' A backend name that matches none of these cases leaves the variable at the zero
            ' value of TipToTipTypes.
            Select Case OldDimension.CurrentAnswer.BackendName
                Case "Brickmould"
                    OldTipToTip = TipToTipTypes.BrickMould
                Case "Rough Opening"
                    OldTipToTip = TipToTipTypes.RoughOpening
                Case "Glass"
                    OldTipToTip = TipToTipTypes.Glass
                Case "Inside Jamb"
                    OldTipToTip = TipToTipTypes.InsideJamb
                Case "Masonry"
                    OldTipToTip = TipToTipTypes.Masonry
                Case "Frame Size"
                    OldTipToTip = TipToTipTypes.FrameSize
            End Select

            Select Case NewDimension.CurrentAnswer.BackendName
                Case "Brickmould"
                    NewTipToTip = TipToTipTypes.BrickMould
                Case "Rough Opening"
                    NewTipToTip = TipToTipTypes.RoughOpening
                Case "Glass"
                    NewTipToTip = TipToTipTypes.Glass
                Case "Inside Jamb"
                    NewTipToTip = TipToTipTypes.InsideJamb
                Case "Masonry"
                    NewTipToTip = TipToTipTypes.Masonry
                Case "Frame Size"
                    NewTipToTip = TipToTipTypes.FrameSize
            End Select

            Dim NewOffsets, OldOffsets As OffsetSettings
            ' Both offset sets are read before anything is written, so the old offsets can be
            ' added back and the new ones subtracted from the same base.
            OldOffsets = GetTipToTipOffsets(Windowset, OldTipToTip)
            NewOffsets = GetTipToTipOffsets(Windowset, NewTipToTip)
            'check what has taken place for the dimension to change...
            Dim OverallFrameHeightDimension, OverallFrameWidthDimension As Dimension
            ' Picks which dimensions receive the tracked tip-to-tip size: the overall frame
            ' dimensions when the new type is Frame Size, otherwise the TipToTip Width and Height
            ' dimensions.
            Select Case NewTipToTip
                Case TipToTipTypes.FrameSize
                    OverallFrameWidthDimension = Windowset.Dimensions("Overall Frame Width")
                    OverallFrameHeightDimension = Windowset.Dimensions("Overall Frame Height")
                Case Else
                    OverallFrameWidthDimension = Windowset.Dimensions("TipToTip Width")
                    OverallFrameHeightDimension = Windowset.Dimensions("TipToTip Height")
            End Select
            Dim NewFrameHeight, NewFrameWidth As Single
            ' These stay 0 when the matching tip-to-tip dimension is absent, and the overwrite
            ' below then starts from 0.
            NewFrameWidth = 0
            NewFrameHeight = 0
            If NewDimension.CurrentAnswerBackendName <> "Frame Size" Then
                'NewDimension took the current size and changed it... calc what the overall frame size would be
                Dim d As Dimension = OverallFrameWidthDimension
                If Not d Is Nothing Then
                    ' Windowset.Width is the frame size under the old type, so adding the old side
                    ' offsets gives the tip-to-tip width.
                    NewFrameWidth = Windowset.Width + OldOffsets.LeftSideOffset + OldOffsets.RightSideOffset
                    Windowset.TrackDimensionChange(d, NewFrameWidth, AnsweredBy.DefaultAnswer)
                End If
                d = OverallFrameHeightDimension
                If Not d Is Nothing Then
                    NewFrameHeight = Windowset.Height + OldOffsets.TopOffset + OldOffsets.BottomOffset
                    Windowset.TrackDimensionChange(d, NewFrameHeight, AnsweredBy.DefaultAnswer)
                End If

                'now check the new tip to tip situation... just overwrite the overall frame size dimensions
                d = Windowset.Dimensions("Overall Frame Width")
                If Not d Is Nothing Then
                    ' Writes the value straight onto the dimension rather than going through
                    ' TrackDimensionChange, so the overall frame size follows the new type's
                    ' offsets.
                    d.SetValueAndAnsweredBy(NewFrameWidth - NewOffsets.RightSideOffset - NewOffsets.LeftSideOffset, AnsweredBy.DefaultAnswer)
                End If

                d = Windowset.Dimensions("Overall Frame Height")
                If Not d Is Nothing Then
                    ' Same as the width step: tip-to-tip height minus the new type's top and
                    ' bottom offsets.
                    d.SetValueAndAnsweredBy(NewFrameHeight - NewOffsets.TopOffset - NewOffsets.BottomOffset, AnsweredBy.DefaultAnswer)
                End If

            ElseIf NewDimension.CurrentAnswerBackendName = "Frame Size" Then
                'someone picked frame size in drop down and had to take this approach.  they took old size and added difference of current tip 2 tip 
                'to old frame size and that was the new frame size.  if the grow/shrink rules have to change because of this, then that needs to take place.

                'check width
                Dim Dim1 As Dimension = Windowset.Dimensions("Overall Frame Width")
                If Not Dim1 Is Nothing Then
                    ' In the Frame Size case the current overall frame value plus the old offsets
                    ' is sent through TrackDimensionChange, so any grow or shrink rules run on the
                    ' resulting size.
                    Windowset.TrackDimensionChange(Dim1, Dim1.Value + OldOffsets.LeftSideOffset + OldOffsets.RightSideOffset, AnsweredBy.DefaultAnswer)
                End If
                'check height
                Dim1 = Windowset.Dimensions("Overall Frame Height")
                If Not Dim1 Is Nothing Then
                    Windowset.TrackDimensionChange(Dim1, Dim1.Value + OldOffsets.TopOffset + OldOffsets.BottomOffset, AnsweredBy.DefaultAnswer)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handler for the adp's CalculateTipToTip event. It ignores senders that are not an
    ''' EdsSystemAdp or that have no assigned windowset.
    ''' </summary>
    Private Sub RunTipToTipCalculation(ByVal sender As Object, ByVal e As EventArgs)

        Dim adp As EdsSystemAdp = TryCast(sender, EdsSystemAdp)
        If adp Is Nothing Then Exit Sub
        If adp.AssignedWindowset Is Nothing Then Exit Sub

        RunTipToTipCalculation(adp.AssignedWindowset)

    End Sub

    ''' <summary>
    ''' Fills e.OffsetsByType with the offsets of each measurement type the windowset reports as
    ''' available, keyed by that type. Types flagged False get no entry.
    ''' </summary>
    Private Sub RequestTipToTipSettingsHandler(ByVal sender As Object, ByVal e As EdsSystemAdp.RequestTipToTipSettingsEventArgs)

        Dim WindowSet As AWindowset = e.SourceWindowset

        Dim AvailableKeys As Dictionary(Of String, Boolean) = GetAvailableTipToTipMeasurementTypes(WindowSet)

        Dim TipToTipType As TipToTipTypes
        Dim RequestedMeasurentDimensionValue As String

        ' Keeps only the dictionary keys whose value is True.
        For Each RequestedMeasurentDimensionValue In (From mValueKeyPair In AvailableKeys Where mValueKeyPair.Value Select mValueKeyPair.Key)

            TipToTipType = SharedLibrary.GetTipToTipType(RequestedMeasurentDimensionValue)
            e.OffsetsByType(TipToTipType) = GetTipToTipOffsets(WindowSet, TipToTipType)

        Next

    End Sub

    ''' <summary>
    ''' Reads the windowset's current tip-to-tip type and runs the standard dimension logic for it.
    ''' </summary>
    Private Sub RunTipToTipCalculation(ByVal windowset As AWindowset)
        StandardTipToTipDimensionLogic(windowset, SharedLibrary.GetTipToTipType(windowset))
    End Sub

#End Region

#Region "Adp Event Handlers"

    ''' <summary>
    ''' Adds DimensionLogic event handlers by methods shared between multiple
    ''' products.
    ''' </summary>
    Public Sub AddAdpDimensionLogicHandlers(ByVal adp As AAdvacnedDrawingParametric)

        ' An adp that is not an EdsSystemAdp gets no handlers.
        Dim systemAdp As EdsSystemAdp = TryCast(adp, EdsSystemAdp)

        If systemAdp IsNot Nothing Then

            ' Removing before adding keeps repeated calls for the same adp from stacking duplicate
            ' subscriptions. RemoveHandler on a handler that is not attached has no effect.
            RemoveHandler systemAdp.CalculateTipToTip, AddressOf RunTipToTipCalculation
            AddHandler systemAdp.CalculateTipToTip, AddressOf RunTipToTipCalculation

            RemoveHandler systemAdp.RequestTipToTipSettings, AddressOf RequestTipToTipSettingsHandler
            AddHandler systemAdp.RequestTipToTipSettings, AddressOf RequestTipToTipSettingsHandler

        End If

    End Sub

#End Region

#Region "Shared calculation methods"

    ''' <summary>
    ''' Sets Custom Sash Split to the Sash Split fraction times a base length. The product type and
    ''' window type choose that length. Example: a slider of height 60 with Sash Split 0.25 and Unit
    ''' scope gets 15.
    ''' </summary>
    Public Overridable Sub SashSplitDimensionLogic(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)

        Dim sashSplitDimension As Dimension = SourceWindow.Dimensions("Sash Split")
        Dim customSashSplitDimension As Dimension = SourceWindow.Dimensions("Custom Sash Split")
        ' The scope starts at the zero value of the enum and becomes Unit only for the product
        ' types listed below.
        Dim sashSplitScope As SashSplitApplicationScopes = 0

        If IsNothing(sashSplitDimension) = False Then

            ' Throws when Sash Split exists but Custom Sash Split does not, or when Sash Split has
            ' no answers.
            If IsNothing(customSashSplitDimension) Then
                Throw SharedLibrary.GenerateStandardPKError("There needs to be a ""Custom Sash Split"" dimension available when a ""Sash Split"" dimension is available.")
            End If

            If sashSplitDimension.Answers.Count <= 0 Then
                Throw SharedLibrary.GenerateStandardPKError("The Sash Split dimension needs at least one answers available for the sash split calculations to work correctly.")
            End If

            Select Case SourceWindow.ProductType
                Case ProductTypes.EcoSelectADW, ProductTypes.EcoSelectADA, ProductTypes.EcoSelectADH, ProductTypes.SteelParkCLASSICINSWING
                    sashSplitScope = SashSplitApplicationScopes.Unit

            End Select

            ' A value of zero or below skips the calculation entirely. Any value above 1 reaches
            ' the throw, so 1.5 fails while 0.5 is used.
            If sashSplitDimension.Value > 0 Then

                If (sashSplitDimension.Value < 0) Or (sashSplitDimension.Value > 1) Then
                    Throw SharedLibrary.GenerateStandardPKError("The values for the Sash Split dimension need to be in a decimal format that represents a percentage (for example 20% = .2).")
                End If

                ' Sliders take height or short side as the base, depending on window type. The
                ' listed inswing and EcoSelect AD types take the unit width. Other product types
                ' are left unchanged.
                Select Case SourceWindow.ProductType
                    Case ProductTypes.slider2, ProductTypes.slider, ProductTypes.SteelParkCLSS, ProductTypes.SteelParkClassicSlider, ProductTypes.EcoSelectS
                        Select Case DetermineSashSplitSourceDimension(SourceWindow)
                            Case SourceSashSplitDimension.Height
                                ' Unit scope uses the window's own height. Set scope uses the
                                ' whole windowset's height.
                                Select Case sashSplitScope
                                    Case SashSplitApplicationScopes.Unit
                                        ' A height of zero or less leaves Custom Sash Split
                                        ' untouched. The same holds for every guarded branch
                                        ' below.
                                        If SourceWindow.Height > 0 Then
                                            customSashSplitDimension.SetValueAndAnsweredBy(SourceWindow.Height * sashSplitDimension.Value, AnsweredBy.DefaultAnswer)
                                        End If
                                    Case SashSplitApplicationScopes.Set
                                        If IsBowOrBay(SourceWindowset) Then

                                        End If
                                        If SourceWindowset.Height > 0 Then
                                            customSashSplitDimension.SetValueAndAnsweredBy(SourceWindowset.Height * sashSplitDimension.Value, AnsweredBy.DefaultAnswer)
                                        End If

                                End Select

                            Case SourceSashSplitDimension.ShortSide
                                ' Short-side bases come from the Frame Short Side dimension for a
                                ' unit, or from Overall Frame Short Side for the set.
                                Select Case sashSplitScope

                                    Case SashSplitApplicationScopes.Unit
                                        If SourceWindow.Dimensions.GetDimensionValue("Frame Short Side") > 0 Then
                                            customSashSplitDimension.SetValueAndAnsweredBy(SourceWindow.Dimensions.GetDimensionValue("Frame Short Side") * sashSplitDimension.Value, AnsweredBy.DefaultAnswer)
                                        End If
                                    Case SashSplitApplicationScopes.Set
                                        If SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Short Side") > 0 Then
                                            customSashSplitDimension.SetValueAndAnsweredBy(SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Short Side") * sashSplitDimension.Value, AnsweredBy.DefaultAnswer)
                                        End If
                                End Select
                        End Select
                    Case ProductTypes.EcoSelectADW, ProductTypes.EcoSelectADA, ProductTypes.SteelParkCLASSICINSWING
                        ' Width-based split. Example: width 40 with Sash Split 0.5 gives 20.
                        If SourceWindow.Width > 0 Then
                            customSashSplitDimension.SetValueAndAnsweredBy(SourceWindow.Width * sashSplitDimension.Value, AnsweredBy.DefaultAnswer)
                        End If
                    Case ProductTypes.EcoSelectADH
                        If SourceWindow.Width > 0 Then
                            customSashSplitDimension.SetValueAndAnsweredBy(SourceWindow.Width * sashSplitDimension.Value, AnsweredBy.DefaultAnswer)
                        End If
                End Select

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True for the product types that SashSplitDimensionLogic computes a split for, and
    ''' False for any other.
    ''' </summary>
    Public Overridable Function DetermineSashSplitVisibility(ByVal SourceWindow As AWindow) As Boolean
        Dim sdcVis As Boolean = False
        Select Case SourceWindow.ProductType
            Case ProductTypes.slider2, ProductTypes.slider, ProductTypes.EcoSelectADW, ProductTypes.EcoSelectADA, ProductTypes.EcoSelectADH, ProductTypes.SteelParkCLSS, ProductTypes.SteelParkClassicSlider, ProductTypes.EcoSelectS, ProductTypes.SteelParkCLASSICINSWING
                sdcVis = True
        End Select
        Return sdcVis
    End Function

    ''' <summary>
    ''' Awning, casement, fixed and quad slider window types measure the split along the short side.
    ''' Every other window type uses height.
    ''' </summary>
    Public Overridable Function DetermineSashSplitSourceDimension(ByVal SourceWindow As AWindow) As SourceSashSplitDimension

        Select Case SourceWindow.WindowType

            Case WindowTypes.AWNAW, WindowTypes.AWNCSMT, WindowTypes.FIXAW, WindowTypes.FIXNAW, WindowTypes.FIXCMT, WindowTypes.FIXNCMT, WindowTypes.SLIDEQUADNONSTD, WindowTypes.SLIDEQUADSTD
                Return SourceSashSplitDimension.ShortSide
            Case Else
                Return SourceSashSplitDimension.Height
        End Select

    End Function

    ''' <summary>
    ''' Unit scope makes the dimension visible and unlocked, disallows common locking and does not
    ''' require every unit to be selected. Set scope shows it only in the current unit and requires
    ''' all units selected, leaving CommonLocked as it was. Hiding changes only the visibility
    ''' settings, not the lock settings.
    ''' </summary>
    Public Sub SetGeneralVisibility(ByVal SourceDimension As Dimension, ByVal SourceSashSplitApplicationScope As SashSplitApplicationScopes, ByVal SourceVisible As Boolean)

        If SourceVisible = True Then
            Select Case SourceSashSplitApplicationScope
                Case SashSplitApplicationScopes.Unit
                    SourceDimension.CommonLogicValue = CommonLogicValues.Visible
                    SourceDimension.Visible = True
                    SourceDimension.CommonLocked = CommonLock.NotAllowed
                    SourceDimension.Locked = False
                    SourceDimension.RequireAllUnitsInWindowSetSelected = False
                Case SashSplitApplicationScopes.Set
                    SourceDimension.CommonLogicValue = CommonLogicValues.VisibleInCurrent
                    SourceDimension.Visible = True
                    SourceDimension.Locked = False
                    SourceDimension.RequireAllUnitsInWindowSetSelected = True
            End Select
        Else
            SourceDimension.CommonLogicValue = CommonLogicValues.Hidden
            SourceDimension.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Bay windowset-level changes: only the property matching the changed dimension's name is
    ''' overwritten on a fresh properties object. Other dimension names return the object as built
    ''' from the windowset.
    ''' </summary>
    Public Overridable Function CalculateBayDimensions(ByVal SourceWindowset As AWindowset, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As BayCalculationProperties

        Dim Props As New BayCalculationProperties(SourceWindowset)
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                Props.OverallFrameWidth = NewDimension.Value
            Case "Overall Frame Height"
                Props.OverallFrameHeight = NewDimension.Value
            Case "Angle Of Deflection"
                Props.AngleOfDeflection = NewDimension.Value
            Case "Projection"
                Props.Projection = NewDimension.Value
        End Select
        Return Props

    End Function
    ''' <summary>
    ''' Per-unit bay changes: a unit on the left or right side sets the flanker frame size, and a
    ''' unit in any other location sets the center unit's size.
    ''' </summary>
    Public Overridable Function CalculateBayDimensions(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As BayCalculationProperties
        Dim Props As New BayCalculationProperties(SourceWindowset)

        Select Case NewDimension.BackendName

            Case "Frame Width"
                Select Case SourceWindow.WindowLocation
                    Case StandardWindowLocations.SideLeft, StandardWindowLocations.SideRight
                        Props.FlankerUnitsFrameWidth = NewDimension.Value
                    Case Else
                        Props.CenterUnitFrameWidth = NewDimension.Value
                End Select

            Case "Frame Height"
                Select Case SourceWindow.WindowLocation
                    Case StandardWindowLocations.SideLeft, StandardWindowLocations.SideRight
                        Props.FlankerUnitsFrameHeight = NewDimension.Value
                    Case Else
                        Props.CenterUnitFrameHeight = NewDimension.Value
                End Select
        End Select

        Return Props

    End Function

    ''' <summary>
    ''' Bow windowset-level changes, mapped the same way as the bay overload.
    ''' </summary>
    Public Overridable Function CalculateBowDimensions(ByVal SourceWindowset As AWindowset, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As BowCalculationProperties

        Dim Props As New BowCalculationProperties(SourceWindowset)
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                Props.OverallFrameWidth = NewDimension.Value
            Case "Overall Frame Height"
                Props.OverallFrameHeight = NewDimension.Value
            Case "Angle Of Deflection"
                Props.AngleOfDeflection = NewDimension.Value
            Case "Projection"
                Props.Projection = NewDimension.Value
        End Select

        Return Props
    End Function
    Public Overridable Function CalculateBowDimensions(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As BowCalculationProperties
        Dim Props As New BowCalculationProperties(SourceWindowset)

        Select Case NewDimension.BackendName
            Case "Frame Width"
                ' The unit's position in the windowset's Windows list picks which unit's frame
                ' width or height is set.
                Props.UnitFrameWidth(SourceWindowset.Windows.IndexOf(SourceWindow)) = NewDimension.Value
            Case "Frame Height"
                Props.UnitFrameHeight(SourceWindowset.Windows.IndexOf(SourceWindow)) = NewDimension.Value
        End Select
        Return Props
    End Function
    ''' <summary>
    ''' Finds the height of a triangle from its three sides with the law of cosines. The angle
    ''' between Width and LeftHead has cosine (W²+L²−R²)/(2·W·L), and the height is LeftHead times
    ''' the sine of that angle. Example: W=6, L=5, R=5 gives cosine 0.6, sine 0.8, height 4.
    ''' </summary>
    Public Overridable Function CalcOffsetTriangleHeight(ByVal Width As Single, ByVal LeftHead As Single, ByVal RightHead As Single) As Single

        Dim LongAngle As Double
        ' When the three lengths cannot form a triangle, the ratio falls outside −1..1 and
        ' Math.Acos returns NaN, which then carries through to the result.
        LongAngle = Math.Acos(((Math.Pow(Width, 2)) + (Math.Pow(LeftHead, 2)) - (Math.Pow(RightHead, 2))) / (2 * Width * LeftHead))
        Dim Height As Single = Math.Sin(LongAngle) * LeftHead

        Return Height

    End Function

    ''' <summary>
    ''' Garden windowset-level changes: overall size, flanker width and slope are copied from the
    ''' changed dimension by its backend name.
    ''' </summary>
    Public Overridable Function CalculateGardenWindowDimensions(ByVal SourceWindowset As AWindowset, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As GardenWindowCalculationProperties
        Dim Props As New GardenWindowCalculationProperties(SourceWindowset)

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                Props.OverallFrameWidth = NewDimension.Value
            Case "Overall Frame Height"
                Props.OverallFrameHeight = NewDimension.Value
            Case "Garden Window Flanker Width"
                Props.FlankerUnitsFrameWidth = NewDimension.Value
            Case "Garden Window Slope"
                Props.GardenWindowSlope = NewDimension.Value
        End Select
        Return Props

    End Function
    ''' <summary>
    ''' Per-unit garden changes: the window's location chooses the flanker, center or transom group,
    ''' and the dimension name chooses the property within that group.
    ''' </summary>
    Public Overridable Function CalculateGardenWindowDimensions(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As GardenWindowCalculationProperties

        Dim Props As New GardenWindowCalculationProperties(SourceWindowset)

        Select Case SourceWindow.WindowLocation
            Case StandardWindowLocations.SideLeft, StandardWindowLocations.SideRight
                Select Case NewDimension.BackendName
                    Case "Frame Width"
                        Props.FlankerUnitsFrameWidth = NewDimension.Value
                    Case "Frame Height"
                        Props.FlankerUnitsFrameHeight = NewDimension.Value
                    Case "Frame Short Side"
                        Props.FlankerUnitsFrameShortSide = NewDimension.Value
                End Select
            Case StandardWindowLocations.Top, StandardWindowLocations.Bottom, StandardWindowLocations.Complex
                Select Case NewDimension.BackendName
                    Case "Frame Width"
                        ' With more than one center unit, the index is the number of windows in
                        ' the set at StartY 0 lying left of this window. Example: units at StartX
                        ' 0, 30 and 60 give the unit at 60 index 2.
                        Dim CenterUnitIndex As Integer = 0
                        If Props.CenterUnitCount > 1 Then
                            Dim w As AWindow
                            For Each w In SourceWindowset.Windows
                                If (w.StartY = 0) AndAlso (w.StartX < SourceWindow.StartX) Then
                                    CenterUnitIndex += 1
                                End If
                            Next
                        End If
                        ' The index is checked against the total window count of the windowset
                        ' before the indexed width is written.
                        If CenterUnitIndex < SourceWindowset.Windows.Count Then
                            Props.CenterUnitFrameWidth(CenterUnitIndex) = NewDimension.Value
                        End If
                    Case "Frame Height"
                        Props.CenterUnitFrameHeight = NewDimension.Value
                End Select
            Case StandardWindowLocations.Transom
                Select Case NewDimension.BackendName
                    Case "Frame Width"
                        ' Transom units are ordered the same way, but the count uses windows with
                        ' StartY above 0.
                        Dim TransomUnitIndex As Integer = 0
                        If Props.TransomUnitCount > 1 Then
                            Dim w As AWindow
                            For Each w In SourceWindowset.Windows
                                If (w.StartY > 0) AndAlso (w.StartX < SourceWindow.StartX) Then
                                    TransomUnitIndex += 1
                                End If
                            Next
                        End If
                        If TransomUnitIndex < SourceWindowset.Windows.Count Then
                            Props.TransomCenterUnitFrameWidth(TransomUnitIndex) = NewDimension.Value
                        End If
                    Case "Frame Height"
                        Props.TransomCenterUnitFrameHeight = NewDimension.Value
                End Select
        End Select

        Return Props

    End Function

    ''' <summary>
    ''' Sky wall windowset-level changes. Transom height and projection are cross-checked, and a
    ''' value failing the check is replaced by the dimension's old value.
    ''' </summary>
    Public Overridable Function CalculateSkyWallDimensions(ByVal sourceWindowset As AWindowset, ByVal newDimension As Dimension, ByVal oldDimension As Dimension) As SkywallUnit.BaseProperties

        Dim properties As New SkywallUnit.BaseProperties(sourceWindowset)

        Select Case newDimension.BackendName

            Case "Overall Frame Height"
                properties.OverallFrameHeight = newDimension.Value

            Case "Overall Frame Width"
                properties.OverallFrameWidth = newDimension.Value

            Case "Sky Wall Face Height"
                properties.FaceHeight = newDimension.Value
            Case "Sky Wall Transom Height"
                ' Transom height is accepted only when it exceeds the current projection.
                ' Otherwise the old value is kept.
                If newDimension.Value > properties.Projection Then
                    properties.TransomHeight = newDimension.Value
                Else
                    properties.TransomHeight = oldDimension.Value
                End If
            Case "Projection"
                Select Case properties.DimensionalEntryTypeString
                    Case "Face Height, Projection, Transom Height"
                        ' In this entry mode, projection is accepted only while it stays below the
                        ' transom height, or when no transom height is set (negative). Example:
                        ' transom 48 and projection 50 keeps the old projection.
                        If (properties.TransomHeight < 0) OrElse (newDimension.Value < properties.TransomHeight) Then
                            properties.Projection = newDimension.Value
                        Else
                            properties.Projection = oldDimension.Value
                        End If
                    Case Else
                        properties.Projection = newDimension.Value
                End Select
            Case "Angle Of Deflection", "Custom Angle Of Deflection"
                ' Degrees are stored as radians, so 90 becomes about 1.571.
                properties.AngleOfDeflection = SharedLibrary.MathHelpers.ConvertDegreesToRadians(newDimension.Value)

            Case "Dimensional Entry Type"
                ' The selected answer object itself is stored, not its value.
                properties.DimensionalEntryType = newDimension.CurrentAnswer
            Case "Roof Pitch Entry"
                'Sky Wall does not have an adp...no need to refresh
                properties.AngleEntryType = SkywallUnit.BaseProperties.AngleEntryType(sourceWindowset)

            ' Rise and run are copied as entered, with no check against other properties.
            Case "Roof Pitch Rise"
                properties.TransomRise = newDimension.Value
            Case "Roof Pitch Run"
                properties.TransomRun = newDimension.Value

        End Select

        Return properties

    End Function

    ''' <summary>
    ''' Per-unit sky wall changes: a transom unit's Frame Height becomes TransomHeight, and any
    ''' other unit's Frame Height becomes FaceHeight. Other dimension names leave the object as
    ''' built.
    ''' </summary>
    Public Overridable Function CalculateSkyWallDimensions(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow, ByVal newDimension As Dimension, ByVal oldDimension As Dimension) As SkywallUnit.BaseProperties

        Dim properties As New SkywallUnit.BaseProperties(sourceWindowset)

        Select Case sourceWindow.WindowLocation
            Case StandardWindowLocations.Transom
                Select Case newDimension.BackendName
                    Case "Frame Height"
                        properties.TransomHeight = newDimension.Value
                End Select
            Case Else
                Select Case newDimension.BackendName
                    Case "Frame Height"
                        properties.FaceHeight = newDimension.Value
                End Select
        End Select

        Return properties

    End Function

#End Region

End Class
