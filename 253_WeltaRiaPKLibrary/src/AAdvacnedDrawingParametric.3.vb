' Converts windows and their mulls into drawing components, and pushes this parametric's geometry
' back onto an assigned window, windowset, group or mull. GenerateFromWindowlist builds the shared
' Components list: first each window's shape pieces, then region pieces for each qualifying mull,
' and then a perimeter pass over the combined list. ResetPropertyBindings fills the
' PropertyToDimension, PropertyToQuestion and PropertyToOther maps for the current AssignedType.
' SyncToAssigned walks those maps, so the bindings must be reset before syncing or it works from
' stale or empty maps.
Imports WeltaRia.PK1
Imports WeltaRia.ClassLibrary


Partial Public MustInherit Class AAdvacnedDrawingParametric : Inherits ASerializableADP : Implements IAdvancedDrawingParametric

#Region "Member Variables"

#End Region

#Region "Untagged"


    ''' <summary>
    ''' Adds to Components; a Nothing list leaves everything untouched. Shape components go in
    ''' first, in window order, and mull region components follow. Mulls are gathered across all
    ''' windows before any are drawn, so a mull shared by two windows is drawn once.
    ''' GetPerimeterComponentsADP runs last, after both kinds of component are in place.
    ''' </summary>
    Public Sub GenerateFromWindowlist(SourceWindowlist As List(Of AWindow)) Implements IAdvancedDrawingParametric.GenerateFromWindowlist
        If SourceWindowlist IsNot Nothing Then

            Dim lstAllMulls As New List(Of Mull)
            ' One shape builder is reused for every window, and its Components are copied out
            ' after each GenerateFromWindow call.
            Dim oSingleParamShape As New GeneralShapeParametric
            Dim oSingleParamRegionComponent As New GenericEUEFParametric

            For Each w As AWindow In SourceWindowlist
                oSingleParamShape.GenerateFromWindow(w)

                ' Mulls come from each window separately. The Contains check below is what keeps a
                ' mull reached from two windows out of the list twice.
                Dim mulls As List(Of Mull) = SharedLibrary.MullSearchHelpers.GetAllWindowMulls(w)

                For Each l As Mull In mulls
                    ' A mull is kept only if it is new to the list and IncludeMullInOuterSegment
                    ' accepts it when checked against the whole window list, not just the current
                    ' window.
                    If Not lstAllMulls.Contains(l) AndAlso
                        SharedLibrary.CalcComLengthHelpers.IncludeMullInOuterSegment(SourceWindowlist, l) Then
                        lstAllMulls.Add(l)
                    End If
                Next l


                ' Copies the pieces produced for this window into this object's own Components.
                If oSingleParamShape IsNot Nothing AndAlso oSingleParamShape.Components.Count > 0 Then
                    Components.AddRange(oSingleParamShape.Components)
                End If

            Next

            For Each l As Mull In lstAllMulls
                ' Mulls with a Value of zero or less, or with no mull type, add no region.
                If l.Value > 0 AndAlso l.MullType <> MullTypes.None Then
                    ' Resetting here stops the region built for the previous mull from being added
                    ' again when this mull yields none.
                    oSingleParamRegionComponent = Nothing
                    If l.ADP IsNot Nothing Then
                        ' A mull that already has an ADP is used as it stands. If that ADP is not
                        ' a GenericEUEFParametric, TryCast gives Nothing and the mull adds
                        ' nothing; it is not rebuilt from its primes.
                        oSingleParamRegionComponent = TryCast(l.ADP, GenericEUEFParametric)
                    Else
                        Dim oPC As Controls.RenderControl.Primes.PrimeContainer = l.oPC
                        If oPC IsNot Nothing AndAlso l.oPC.oPrimes IsNot Nothing AndAlso l.oPC.oPrimes.Count() > 0 Then
                            ' Only the first prime in the container is used to build the region.
                            Dim sn As Object = l.oPC.oPrimes(0)
                            If sn IsNot Nothing Then
                                oSingleParamRegionComponent = New GenericEUEFParametric()
                                ' Matching on GetType() picks exact types only. A subclass of
                                ' DrawRectangle or DrawRegion falls through both cases, which
                                ' leaves an empty region that the count check below skips.
                                Select Case sn.GetType()
                                    Case GetType(Controls.RenderControl.Primes.DrawRectangle)
                                        Dim oDrawRectangle = TryCast(sn, Controls.RenderControl.Primes.DrawRectangle)
                                        If oDrawRectangle IsNot Nothing Then
                                            oSingleParamRegionComponent.Components.AddRange((New RegionComponent(oDrawRectangle).Components))
                                        End If
                                    Case GetType(Controls.RenderControl.Primes.DrawRegion)
                                        Dim oDrawRegion = TryCast(sn, Controls.RenderControl.Primes.DrawRegion)
                                        If oDrawRegion IsNot Nothing Then
                                            oSingleParamRegionComponent.Components.AddRange((New RegionComponent(oDrawRegion).Components))
                                        End If
                                End Select
                                ' Pieces are sorted clockwise first, so that the properties
                                ' recalculated next are derived from ordered components.
                                oSingleParamRegionComponent.SortComponentsClockwise()
                                oSingleParamRegionComponent.RecalcuatePropertiesFromComponents()
                            End If
                        End If
                    End If
                    ' Only a region that actually holds components contributes them to this
                    ' drawing.
                    If oSingleParamRegionComponent IsNot Nothing AndAlso oSingleParamRegionComponent.Components.Count > 0 Then
                        Components.AddRange(oSingleParamRegionComponent.Components)
                    End If
                End If
            Next l

            GetPerimeterComponentsADP()

        End If
    End Sub

    ''' <summary>
    ''' Copies position, size, shape and facing onto a window, with each numeric value converted to
    ''' Single. The three frame values are written through QnAHelpers using the window-level
    ''' dimension names.
    ''' </summary>
    Public Sub UpdateWindow(SourceWindow As AWindow) Implements IAdvancedDrawingParametric.UpdateWindow
        SourceWindow.StartX = Convert.ToSingle(StartX)
        SourceWindow.StartY = Convert.ToSingle(StartY)

        SourceWindow.Width = Convert.ToSingle(Width)
        SourceWindow.Height = Convert.ToSingle(Height)

        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindow, "Frame Short Side", Convert.ToSingle(ShortSide))
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindow, "Frame Head Length", Convert.ToSingle(HeadLength))
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindow, "Frame Radius", Convert.ToSingle(Radius))

        SourceWindow.WindowType = Shape
        SourceWindow.Facing = Facing
    End Sub

    ''' <summary>
    ''' Does the same as UpdateWindow for a windowset, but uses the "Overall Frame" dimension names.
    ''' It sets facing through SetFacingAndFacingAnsweredBy so that the value is recorded as
    ''' answered manually.
    ''' </summary>
    Public Sub UpdateWindowset(SourceWindowset As AWindowset) Implements IAdvancedDrawingParametric.UpdateWindowset
        SourceWindowset.StartX = Convert.ToSingle(StartX)
        SourceWindowset.StartY = Convert.ToSingle(StartY)

        SourceWindowset.Width = Convert.ToSingle(Width)
        SourceWindowset.Height = Convert.ToSingle(Height)

        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Short Side", Convert.ToSingle(ShortSide))
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Head Length", Convert.ToSingle(HeadLength))
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Radius", Convert.ToSingle(Radius))

        SourceWindowset.Shape = Shape
        SourceWindowset.SetFacingAndFacingAnsweredBy(Facing, AnsweredBy.Manual)
    End Sub

    ''' <summary>
    ''' Writes the same values as UpdateWindow, but sets the frame dimensions directly on the
    ''' window's Dimensions collection rather than going through QnAHelpers. It records no
    ''' answered-by source for facing.
    ''' </summary>
    Public Sub UpdateWindowDimensions(SourceWindow As AWindow)

        SourceWindow.StartX = Convert.ToSingle(StartX)
        SourceWindow.StartY = Convert.ToSingle(StartY)
        SourceWindow.Facing = Facing
        SourceWindow.WindowType = Shape
        SourceWindow.Width = Convert.ToSingle(Width)
        SourceWindow.Height = Convert.ToSingle(Height)

        If Not IsNothing("Frame Short Side") Then
            SourceWindow.Dimensions.SetDimensionValue("Frame Short Side", Convert.ToSingle(ShortSide))
        End If
        If Not IsNothing("Frame Head Length") Then
            SourceWindow.Dimensions.SetDimensionValue("Frame Head Length", Convert.ToSingle(HeadLength))
        End If
        If Not IsNothing("Frame Radius") Then
            SourceWindow.Dimensions.SetDimensionValue("Frame Radius", Convert.ToSingle(Radius))
        End If

    End Sub

    ''' <summary>
    ''' Stores the ID only while no window object is assigned. It returns False and keeps the old ID
    ''' once oAssignedWindow is set.
    ''' </summary>
    Public Function SetAssignedWindowID(NewID As Guid) As Boolean
        If oAssignedWindow Is Nothing Then
            oAssignedWindowID = NewID
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Bindable List Helpers"

    ''' <summary>
    ''' Clears all binding maps, then rebuilds them from the assigned item unless
    ''' OnResettingPropertyBindings returns True, in which case the maps stay empty for the override
    ''' to fill. Property names are keys: PropertyToDimension entries point at live Dimension
    ''' objects, and PropertyToOther entries hold current values or Nothing. Each key is added at
    ''' most once in every case branch.
    ''' </summary>
    Protected Overridable Sub ResetPropertyBindings()
        PropertyToDimension.Clear()
        PropertyToQuestion.Clear()
        PropertyToOther.Clear()
        ' This map is the only one checked for Nothing before clearing.
        If oPropertyToDrawing IsNot Nothing Then oPropertyToDrawing.Clear()

        If Not OnResettingPropertyBindings() Then
            Dim oDimension As Dimension = Nothing
            ' An AssignedType with no matching case leaves every map empty, so SyncToAssigned then
            ' finds nothing to sync.
            Select Case AssignedType

                Case ADPAssignedItemTypes.Window
                    ' Dimensions are looked up by measurement type, and a dimension the window
                    ' lacks is simply left unbound rather than added as Nothing.
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.Width)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Width", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.Height)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Height", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.ShortSide)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("ShortSide", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.HeadLength)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("HeadLength", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.Radius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Radius", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.MinorRadius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("MinorRadius", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.MajorRadius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("MajorRadius", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.XAxis)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("XAxis", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.YAxis)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("YAxis", oDimension)
                    ' The hold dimensions are found by name, not by measurement type.
                    oDimension = AssignedWindow.Dimensions("Hold Width")
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Hold Width", oDimension)
                    oDimension = AssignedWindow.Dimensions("Hold Height")
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Hold Height", oDimension)

                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.CalloutWidth)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("CalloutWidth", oDimension)
                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.CalloutHeight)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("CalloutHeight", oDimension)

                    oDimension = AssignedWindow.Dimensions.FindByType(MeasurementTypes.FacingIsRoundedUp)
                    ' For a sub-unit window, Facing binds to the FacingIsRoundedUp dimension; for
                    ' any other window it binds to the window's Facing value below. The two
                    ' conditions exclude each other, so Facing is added only once.
                    If oDimension IsNot Nothing AndAlso AssignedWindow.IsSubUnit Then PropertyToDimension.Add("Facing", oDimension)

                    ' These entries record the window's current values, which are not dimensions.
                    PropertyToOther.Add("StartX", AssignedWindow.StartX)
                    PropertyToOther.Add("StartY", AssignedWindow.StartY)
                    PropertyToOther.Add("Shape", AssignedWindow.Shape)
                    If Not AssignedWindow.IsSubUnit Then PropertyToOther.Add("Facing", AssignedWindow.Facing)
                    PropertyToOther.Add("SubUnitName", SubUnitCreationAttributes.SubUnitName)
                    ' AssignedOffsets is registered with no value.
                    PropertyToOther.Add("AssignedOffsets", Nothing)

                Case ADPAssignedItemTypes.Windowset
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Width)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Width", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Height)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Height", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.ShortSide)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("ShortSide", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.HeadLength)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("HeadLength", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Radius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Radius", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.MinorRadius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("MinorRadius", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.MajorRadius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("MajorRadius", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.XAxis)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("XAxis", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.YAxis)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("YAxis", oDimension)
                    oDimension = AssignedWindowset.Dimensions("Hold Width")
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Hold Width", oDimension)
                    oDimension = AssignedWindowset.Dimensions("Hold Height")
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Hold Height", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.CalloutWidth)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("CalloutWidth", oDimension)
                    oDimension = AssignedWindowset.Dimensions.FindByType(MeasurementTypes.CalloutHeight)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("CalloutHeight", oDimension)
                    PropertyToOther.Add("StartX", AssignedWindowset.StartX)
                    PropertyToOther.Add("StartY", AssignedWindowset.StartY)
                    PropertyToOther.Add("Shape", AssignedWindowset.Shape)
                    ' Windowset facing binds only as a plain value, with no dimension lookup.
                    PropertyToOther.Add("Facing", AssignedWindowset.Facing)
                    PropertyToOther.Add("AssignedOffsets", Nothing)

                Case ADPAssignedItemTypes.WindowGroup
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Width)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Width", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Height)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Height", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.ShortSide)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("ShortSide", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.HeadLength)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("HeadLength", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Radius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Radius", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.MinorRadius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("MinorRadius", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.MajorRadius)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("MajorRadius", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.XAxis)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("XAxis", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.YAxis)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("YAxis", oDimension)
                    ' A window group binds Facing to its FacingIsRoundedUp dimension with no
                    ' sub-unit check. Its Shape comes from the "Configuration Shape" dimension,
                    ' and it has no StartX or StartY bindings.
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.FacingIsRoundedUp)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Facing", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.CalloutWidth)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("CalloutWidth", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.CalloutHeight)
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("CalloutHeight", oDimension)
                    oDimension = AssignedWindowGroup.Dimensions("Configuration Shape")
                    If oDimension IsNot Nothing Then PropertyToDimension.Add("Shape", oDimension)
                    PropertyToOther.Add("AssignedOffsets", Nothing)

                Case ADPAssignedItemTypes.Mull
                    ' A mull has no dimension bindings; its position and size are bound only as
                    ' values, and the hold, offset and shape keys are registered with Nothing.
                    PropertyToOther.Add("StartX", AssignedMull.StartX)
                    PropertyToOther.Add("StartY", AssignedMull.StartY)
                    PropertyToOther.Add("Width", AssignedMull.Width)
                    PropertyToOther.Add("Height", AssignedMull.Height)
                    PropertyToOther.Add("Hold Width", Nothing)
                    PropertyToOther.Add("Hold Height", Nothing)
                    PropertyToOther.Add("AssignedOffsets", Nothing)
                    PropertyToOther.Add("Shape", Nothing)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns True if any bound target was written. Dimension and question bindings are synced
    ''' only when their SyncSettings flags are on, but PropertyToOther is walked unconditionally.
    ''' For each binding, the IsSyncRequired check decides whether the matching SyncToAssigned call
    ''' runs.
    ''' </summary>
    Public Overridable Function SyncToAssigned() As Boolean Implements IAdvancedDrawingParametric.SyncToAssigned
        Const cSyncTolerance As Double = 0.001
        Dim bAnyChanged As Boolean = False

        If SyncSettings.SyncDimensions Then
            For Each kvp In PropertyToDimension
                If IsSyncRequiredForDimensionWithEvent(kvp.Key, kvp.Value) Then
                    SyncToAssignedDimensionWithEvent(kvp.Key, kvp.Value)
                    bAnyChanged = True
                End If
            Next
        End If

        If SyncSettings.SyncQuestions Then
            For Each kvp In PropertyToQuestion
                If IsSyncRequiredForQuestionWithEvent(kvp.Key, kvp.Value) Then
                    SyncToAssignedQuestionWithEvent(kvp.Key, kvp.Value)
                    bAnyChanged = True
                End If
            Next
        End If

        For Each kvp In PropertyToOther
            If IsSyncRequiredForOtherWithEvent(kvp.Key, kvp.Value) Then
                SyncToAssignedOtherWithEvent(kvp.Key, kvp.Value)
                bAnyChanged = True
            End If
        Next


        ' Secondary sub-unit windows also get three derived dimensions written directly and marked
        ' as answered manually, but only when dimension syncing is on.
        If SyncSettings.SyncDimensions AndAlso AssignedWindow IsNot Nothing AndAlso
                AssignedWindow.SubUnitType = SubUnitTypes.Secondary Then
            Dim oDim As Dimension
            'short side
            oDim = AssignedWindow.Dimensions.FindByType(MeasurementTypes.ShortSideInToOut)
            If oDim IsNot Nothing Then
                Dim nNewVal As Double = ShortSide
                ' A value is rewritten when exactly one side is NaN or they differ by more than
                ' 0.001. When both are NaN, Math.Abs yields NaN, the comparison is False, and
                ' nothing is written. For example, 12.0 against a stored 12.0005 is left alone.
                If Double.IsNaN(nNewVal) <> Single.IsNaN(oDim.Value) OrElse
                   Math.Abs(nNewVal - oDim.Value) > cSyncTolerance Then
                    oDim.SetValueAndAnsweredBy(Convert.ToSingle(nNewVal), AnsweredBy.Manual)
                    bAnyChanged = True
                End If
            End If
            'width to center
            oDim = AssignedWindow.Dimensions.FindByType(MeasurementTypes.XAxis)
            If oDim IsNot Nothing Then
                ' XAxis holds the horizontal centre: StartX 10 with Width 30 gives 25.
                Dim nNewVal As Double = Me.StartX + Me.Width / 2.0
                If Double.IsNaN(nNewVal) <> Single.IsNaN(oDim.Value) OrElse
                   Math.Abs(nNewVal - oDim.Value) > cSyncTolerance Then
                    oDim.SetValueAndAnsweredBy(Convert.ToSingle(nNewVal), AnsweredBy.Manual)
                    bAnyChanged = True
                End If
            End If
            'length to center
            oDim = AssignedWindow.Dimensions.FindByType(MeasurementTypes.YAxis)
            If oDim IsNot Nothing Then
                ' YAxis holds Radius minus Height: Radius 40 with Height 15 gives 25.
                Dim nNewVal As Double = Me.Radius - Me.Height
                If Double.IsNaN(nNewVal) <> Single.IsNaN(oDim.Value) OrElse
                   Math.Abs(nNewVal - oDim.Value) > cSyncTolerance Then
                    oDim.SetValueAndAnsweredBy(Convert.ToSingle(nNewVal), AnsweredBy.Manual)
                    bAnyChanged = True
                End If
            End If
        End If

        Return bAnyChanged
    End Function


#End Region

End Class
