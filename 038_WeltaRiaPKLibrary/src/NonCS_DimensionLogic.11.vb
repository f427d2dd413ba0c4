' Applies the geometry rules for parallelogram, pitched parallelogram and clipped-right-triangle
' windowsets, then pushes the windowset's overall dimensions down onto its child windows. The
' change handlers read and write the windowset's Dimensions collection by backend name. A "Yes"
' answer on Roof Pitch Entry switches them into pitch-driven mode, where the run is set to 12 and
' offsets, head lengths or heights are derived from rise over run. In every mode, values that fall
' out of range are written back with AnsweredBy.System. The fill methods use those settled overall
' values to compute each window's sloped head length and pitch angle; clip-corner fill first
' decides each window's type from where it sits against the clip boundary. Two private helpers
' report how the first window's call height or call width is measured.
Imports ZALDETIA.DataLayer.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary
Imports WeltaRia
Imports APDS = ZALDETIA.WindowClassLibrary.APK


Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Decides pitch mode (PermissibleRun) from the Roof Pitch Entry answer, then either derives
    ''' the pitch offset as width × rise / run and exits, or only keeps height and offset apart.
    ''' PermissibleRun stays False when the entry has no answer at all.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicParallelogram(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Parallelogram]>")
        Dim PermissibleRun As Boolean
        Dim RiseAdjust As Single
        ' Answering Yes locks the offset so it can only be derived, fixes the run at 12 and
        ' back-computes the rise from the current offset: offset 12 on width 48 gives rise 12 × 12
        ' / 48 = 3.
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then
                If (windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes") Then
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = True
                    PermissibleRun = True
                    windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.System)
                    ' With zero width the rise is not recomputed and keeps its previous value.
                    If windowset.Width > 0 Then
                        windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(windowset.Dimensions("Roof Pitch Run").Value * windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width, AnsweredBy.System)
                    End If
                Else
                    ' Any answer other than Yes unlocks the offset for direct entry and leaves the
                    ' handler in manual mode.
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = False
                    PermissibleRun = False
                End If
            End If
        ElseIf Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then
            If (windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes") Then
                PermissibleRun = True
            Else
                PermissibleRun = False
            End If
        End If

        If PermissibleRun Then
            Select Case NewDimension.BackendName
                Case "Overall Frame Width"
                    ' The offset follows the new width at the current pitch: width 60, rise 3, run
                    ' 12 gives 15. If that reaches the height, the width entry is overwritten with
                    ' windowset.Width and the offset is left unchanged.
                    RiseAdjust = NewDimension.Value * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                    If RiseAdjust >= windowset.Height Then
                        NewDimension.SetValueAndAnsweredBy(windowset.Width, AnsweredBy.System)
                    Else
                        windowset.Dimensions("Overall Frame Pitch Offset").SetValueAndAnsweredBy(RiseAdjust, AnsweredBy.System)
                    End If
                Case "Overall Frame Height"
                    ' In pitch mode a height below the offset is overwritten with
                    ' windowset.Height.
                    If NewDimension.Value < windowset.Dimensions("Overall Frame Pitch Offset").Value Then
                        NewDimension.SetValueAndAnsweredBy(windowset.Height, AnsweredBy.System)
                    End If
                ' These names make no change in pitch mode.
                Case "Frame Pitch Offset", "Roof Pitch Entry"
                Case "Roof Pitch Rise"
                    ' New offset = width × rise / run. If it reaches the height, the height grows
                    ' by the change in offset, so height minus offset stays fixed. Example: width
                    ' 48, rise 6, run 12, height 20, old offset 12 gives offset 24 and height 24 +
                    ' 20 − 12 = 32; the difference stays 8.
                    RiseAdjust = windowset.Width * NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                    If RiseAdjust >= windowset.Height Then
                        windowset.Height = RiseAdjust + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                    End If
                    windowset.Dimensions("Overall Frame Pitch Offset").SetValueAndAnsweredBy(RiseAdjust, AnsweredBy.System)
                Case "Roof Pitch Run"
                    ' Same rule with the new run as divisor, so a longer run gives a flatter pitch
                    ' and a smaller offset.
                    RiseAdjust = windowset.Width * windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                    If RiseAdjust >= windowset.Height Then
                        windowset.Height = RiseAdjust + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                    End If
                    windowset.Dimensions("Overall Frame Pitch Offset").SetValueAndAnsweredBy(RiseAdjust, AnsweredBy.System)
            End Select
            ' Leaving here keeps the manual-mode guards below from running over derived values.
            Exit Sub
        End If
        ' Manual mode: width passes unchecked, height must stay above the offset and the offset
        ' below the height.
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
            Case "Overall Frame Height"
                If (NewDimension.Value <= windowset.Dimensions("Overall Frame Pitch Offset").Value) Then
                    NewDimension.SetValueAndAnsweredBy(windowset.Height, AnsweredBy.System)
                End If
            Case "Overall Frame Pitch Offset"
                If NewDimension.Value >= windowset.Height Then
                    ' An offset at or above the height is replaced by the value read from the
                    ' windowset's Overall Frame Pitch Offset entry.
                    NewDimension.SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Pitch Offset").Value, AnsweredBy.System)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Follows the parallelogram handler step for step: the same pitch-mode decision, the same run
    ''' of 12, the same derived offset and the same manual guards. Only the log text differs.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicPitchedParallelogram(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[PitchedParallelogram]>")
        Dim PermissibleRun As Boolean
        Dim RiseAdjust As Single
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then
                If (windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes") Then
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = True
                    PermissibleRun = True
                    windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.System)
                    If windowset.Width > 0 Then
                        windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(windowset.Dimensions("Roof Pitch Run").Value * windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width, AnsweredBy.System)
                    End If
                Else
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = False
                    PermissibleRun = False
                End If
            End If
        ElseIf Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then
            If (windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes") Then
                PermissibleRun = True
            Else
                PermissibleRun = False
            End If
        End If

        If PermissibleRun Then
            Select Case NewDimension.BackendName
                Case "Overall Frame Width"
                    ' Offset tracks width at the current pitch; reaching the height puts
                    ' windowset.Width back into the width entry instead.
                    RiseAdjust = NewDimension.Value * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                    If RiseAdjust >= windowset.Height Then
                        NewDimension.SetValueAndAnsweredBy(windowset.Width, AnsweredBy.System)
                    Else
                        windowset.Dimensions("Overall Frame Pitch Offset").SetValueAndAnsweredBy(RiseAdjust, AnsweredBy.System)
                    End If
                Case "Overall Frame Height"
                    If NewDimension.Value < windowset.Dimensions("Overall Frame Pitch Offset").Value Then
                        NewDimension.SetValueAndAnsweredBy(windowset.Height, AnsweredBy.System)
                    End If
                Case "Frame Pitch Offset", "Roof Pitch Entry"
                Case "Roof Pitch Rise"
                    ' Height grows by the offset change when the new offset reaches it, keeping
                    ' height minus offset fixed.
                    RiseAdjust = windowset.Width * NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                    If RiseAdjust >= windowset.Height Then
                        windowset.Height = RiseAdjust + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                    End If
                    windowset.Dimensions("Overall Frame Pitch Offset").SetValueAndAnsweredBy(RiseAdjust, AnsweredBy.System)
                Case "Roof Pitch Run"
                    RiseAdjust = windowset.Width * windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                    If RiseAdjust >= windowset.Height Then
                        windowset.Height = RiseAdjust + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                    End If
                    windowset.Dimensions("Overall Frame Pitch Offset").SetValueAndAnsweredBy(RiseAdjust, AnsweredBy.System)
            End Select
            Exit Sub
        End If

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
            Case "Overall Frame Height"
                If (NewDimension.Value <= windowset.Dimensions("Overall Frame Pitch Offset").Value) Then
                    NewDimension.SetValueAndAnsweredBy(windowset.Height, AnsweredBy.System)
                End If
            Case "Overall Frame Pitch Offset"
                If NewDimension.Value >= windowset.Height Then
                    NewDimension.SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Pitch Offset").Value, AnsweredBy.System)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Treats width minus head length as the sloped run and height as the rise over it, so pitch =
    ''' height / (width − head length). The handler reverts non-positive entries and checks that
    ''' enough is known (AllGood). It then re-derives head length, width or height so the three stay
    ''' consistent with that pitch.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicClippedRightTriangle(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[ClippedRightTriangle]>")
        Dim i As Integer
        Dim AllGood As Boolean
        Dim testD As Dimension
        Dim RoofPitchEntry As Dimension
        Dim Height As Dimension = Nothing
        Dim Depth2 As Dimension = Nothing
        Dim HeadLength As Dimension = Nothing
        Dim roofPitch As Single
        Dim tempHeight As Single
        Dim tempDepth As Single
        Dim tempHeadLength As Single
        Dim generalX As String
        Dim generalY As String
        Dim varAdj As String = Nothing
        Dim enteredX As Boolean
        Dim g As Single
        ' Undoing non-positive entries first means each case below sees a positive value for the
        ' changed dimension.
        If NewDimension.Value <= 0 Then
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
        End If
        generalX = "Roof Pitch Rise"
        generalY = "Roof Pitch Run"
        Dim InputValue As Single
        ' These locals point at the windowset's own Dimension objects, so setting values through
        ' them changes the windowset's entries.
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            Height = CType(windowset.Dimensions("Overall Frame Height"), Dimension)
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            Depth2 = CType(windowset.Dimensions("Overall Frame Width"), Dimension)
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Head Length")) Then
            HeadLength = CType(windowset.Dimensions("Overall Frame Head Length"), Dimension)
        End If
        ' Choosing Yes fixes the run at 12 before the Roof Pitch Entry case below computes the
        ' rise from it.
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            RoofPitchEntry = NewDimension
            If NewDimension.CurrentAnswer.BackendName = "Yes" Then
                windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.System)
            End If
        Else
            RoofPitchEntry = windowset.Dimensions("Roof Pitch Entry")
        End If
        enteredX = False
        ' Pitch mode (enteredX) needs the entry's current answer to be the very "Yes" answer
        ' object and a positive rise. The pitch is rise over run: rise 6, run 12 gives 0.5.
        If (RoofPitchEntry.CurrentAnswer Is RoofPitchEntry.Answers("Yes")) Then
            If windowset.Dimensions(generalX).Value > 0 Then
                enteredX = True
                roofPitch = windowset.Dimensions(generalX).Value / windowset.Dimensions(generalY).Value
            End If
        End If
        AllGood = False
        g = 0
        ' Counts positive dimensions whose backend name contains Width, Height or Head. A
        ' dimension with no positive entry still counts when it is the changed dimension and its
        ' new value is positive. Any name containing the word matches, so g counts matching names,
        ' not the three overall dimensions.
        For i = 1 To 3
            If i = 1 Then
                varAdj = "Width"
            End If
            If i = 2 Then
                varAdj = "Height"
            End If
            If i = 3 Then
                varAdj = "Head"
            End If
            For Each testD In windowset.Dimensions
                If InStr(testD.BackendName, varAdj) > 0 And testD.Value > 0 Then
                    g = g + 1
                ElseIf (testD.BackendName = NewDimension.BackendName) Then
                    If InStr(NewDimension.BackendName, varAdj) > 0 And NewDimension.Value > 0 Then
                        g = g + 1
                    End If
                End If
            Next testD
        Next i
        ' The recalculation runs only with exactly three matches or a usable pitch; otherwise
        ' nothing beyond the reverts above happens.
        If g = 3 Then
            AllGood = True
        ElseIf enteredX Then
            AllGood = True
        End If

        ' These copies are taken before any case below changes the dimensions.
        tempHeight = Height.Value
        tempDepth = Depth2.Value
        tempHeadLength = tempDepth - HeadLength.Value

        'If i have two/three dimensions and i'm inputting a value for one of those component dimensions
        '   then, figure out the value for the component/third dimension
        If AllGood Then

            Select Case NewDimension.BackendName
                Case "Overall Frame Width"
                    Depth2 = NewDimension
                    If enteredX Then
                        'Find the value for the Depth of the triangle given the Angle and the Height
                        InputValue = Depth2.Value - Height.Value / roofPitch
                        If InputValue <= 0 Then
                            'If the user enters a value for Depth that is going to
                            '  translate to the restriction of zero then
                            '  overwrite user entered with old value
                            Depth2.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                        Else
                            'If the value is valid then change it
                            If Depth2.Value > HeadLength.Value Then
                                ' The pitch is re-derived from the old width so that the sloped
                                ' run is kept and the head length absorbs the change. Example:
                                ' height 24, old width 48, head 24 gives pitch 1; a new width of
                                ' 60 gives head 60 − 24 = 36. A width that is not above the head
                                ' length changes nothing.
                                roofPitch = Height.Value / (OldDimension.Value - HeadLength.Value)
                                InputValue = Depth2.Value - Height.Value / roofPitch
                                If InputValue <= 0 Then
                                    'If the user enters a value for Depth that is going to
                                    '  translate to the restriction of zero then
                                    '  overwrite user entered with old value
                                    Depth2.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                                Else
                                    HeadLength.SetValueAndAnsweredBy((InputValue), AnsweredBy.System)
                                End If
                            End If
                        End If
                    End If
                Case "Overall Frame Height"
                    Height = NewDimension
                    If enteredX Then
                        'Find the value for the Height of the triangle given the Angle and the Depth
                        InputValue = Depth2.Value - Height.Value / roofPitch
                        ' The head length absorbs a height change: pitch 0.5, width 48, height 12
                        ' gives head 48 − 24 = 24. With height 30, 48 − 60 is negative, so the
                        ' height is reset to (width − head) × pitch instead.
                        If InputValue <= 0 Then
                            'If the user enters a value for Height that is going to
                            '  translate to the restriction of zero then
                            '  overwrite user entered with old value
                            Height.SetValueAndAnsweredBy((Depth2.Value - HeadLength.Value) * roofPitch, AnsweredBy.System)
                        Else
                            HeadLength.SetValueAndAnsweredBy((InputValue), AnsweredBy.System)
                        End If
                    End If
                Case "Overall Frame Head Length"
                    HeadLength = NewDimension
                    If enteredX Then
                        ' In pitch mode the width follows: head 30, height 12, pitch 0.5 gives
                        ' width 30 + 24 = 54. Without a pitch, only a head length at or beyond the
                        ' width is reverted.
                        Depth2.SetValueAndAnsweredBy(HeadLength.Value + Height.Value / roofPitch, AnsweredBy.System)
                    Else
                        If (HeadLength.Value >= Depth2.Value) Then
                            HeadLength.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                        End If
                    End If
                Case "Roof Pitch Entry"
                    ' Fills in the rise from the current shape against the run of 12: height 12,
                    ' width 48, head 24 gives rise 12 × 12 / 24 = 6. Nothing is written while any
                    ' of the three is zero.
                    If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                        'If the pitch was entered then fill in the generalXY array
                        If HeadLength.Value > 0 And Height.Value > 0 And Depth2.Value > 0 Then
                            'If dimenions are filled in, updated Roof Pitch Entry values
                            windowset.Dimensions(generalX).SetValueAndAnsweredBy(windowset.Dimensions(generalY).Value * Height.Value / (Depth2.Value - HeadLength.Value), AnsweredBy.System)
                        End If
                    End If
                Case "Roof Pitch Rise"
                    If NewDimension.Value <= 0 Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                    Else
                        ' The new pitch moves the head length, or the height when the head would
                        ' drop to zero or below, as in the height case. It needs a positive width
                        ' and a positive head length or height.
                        roofPitch = NewDimension.Value / windowset.Dimensions(generalY).Value
                        If Depth2.Value > 0 And (HeadLength.Value > 0 Or Height.Value > 0) Then
                            'Find the value for the Depth of the triangle given the Angle and the Height
                            InputValue = Depth2.Value - Height.Value / roofPitch
                            If InputValue <= 0 Then
                                Height.SetValueAndAnsweredBy((Depth2.Value - HeadLength.Value) * roofPitch, AnsweredBy.System)
                            Else
                                HeadLength.SetValueAndAnsweredBy((InputValue), AnsweredBy.System)
                            End If
                        End If
                    End If
                Case "Roof Pitch Run"
                    If NewDimension.Value <= 0 Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                    Else
                        If Depth2.Value > 0 And (HeadLength.Value > 0 Or Height.Value > 0) Then
                            ' The pitch is the current rise over the new run; the same
                            ' head-or-height rule follows.
                            roofPitch = windowset.Dimensions(generalX).Value / NewDimension.Value
                            InputValue = Depth2.Value - Height.Value / roofPitch
                            If InputValue <= 0 Then
                                Height.SetValueAndAnsweredBy((Depth2.Value - HeadLength.Value) * roofPitch, AnsweredBy.System)
                            Else
                                HeadLength.SetValueAndAnsweredBy((InputValue), AnsweredBy.System)
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the first window has a Call Height dimension measured as the
    ''' perpendicular short side. It returns False with no windows or no such dimension, and later
    ''' windows are never checked.
    ''' </summary>
    Private Function CallHeightSetsShortSide(ByVal Windowset As AWindowset) As Boolean
        Dim FirstWindow As AWindow
        Dim ciDimension As Dimension

        CallHeightSetsShortSide = False
        If Windowset.Windows.Count > 0 Then
            FirstWindow = Windowset.Windows(0)
            ciDimension = FirstWindow.Dimensions("Call Height")
            If Not ciDimension Is Nothing Then
                If ciDimension.CallSizeMeasurementKind = MeasurementTypes.Perpendicular_Short_Side Then
                    CallHeightSetsShortSide = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the first window's Call Width dimension is measured as a radius;
    ''' otherwise False, as above.
    ''' </summary>
    Private Function CallWidthSetsRadius(ByVal Windowset As AWindowset) As Boolean
        Dim FirstWindow As AWindow
        Dim ciDimension As Dimension

        CallWidthSetsRadius = False
        If Windowset.Windows.Count > 0 Then
            FirstWindow = Windowset.Windows(0)
            ciDimension = FirstWindow.Dimensions("Call Width")
            If Not ciDimension Is Nothing Then
                If ciDimension.CallSizeMeasurementKind = MeasurementTypes.Radius Then
                    CallWidthSetsRadius = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes values only when width, height and offset are all positive; otherwise no window is
    ''' touched. The head length is the hypotenuse of width and offset, the side length is height
    ''' minus offset, and the angle is atan(offset / width) in radians. Example: width 48, offset
    ''' 14, height 40 gives head 50, side 26 and angle about 0.284.
    ''' </summary>
    Public Overridable Sub FillPitchedParallelogram(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[PitchedParallelogram]>")
        Dim w As AWindow
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Pitch Offset").Value > 0 Then
            For Each w In windowset.Windows
                w.Dimensions("Frame Width").SetValueAndAnsweredBy(windowset.Width, AnsweredBy.System)
                w.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.System)
                w.Dimensions("Frame Pitch Offset").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Pitch Offset").Value, AnsweredBy.System)
                w.Dimensions("Frame Head Length").SetValueAndAnsweredBy(Math.Sqrt(windowset.Width ^ 2 + windowset.Dimensions("Overall Frame Pitch Offset").Value ^ 2), AnsweredBy.System)
                w.Dimensions("Frame Side Length").SetValueAndAnsweredBy(windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value, AnsweredBy.System)
                w.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(Math.Atan(windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width), AnsweredBy.System)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Produces the same per-window values as the pitched-parallelogram fill, under the same
    ''' all-positive requirement.
    ''' </summary>
    Public Overridable Sub FillParallelogram(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[Parallelogram]>")
        Dim w As AWindow
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Pitch Offset").Value > 0 Then
            For Each w In windowset.Windows
                w.Dimensions("Frame Width").SetValueAndAnsweredBy(windowset.Width, AnsweredBy.System)
                w.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.System)
                w.Dimensions("Frame Pitch Offset").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Pitch Offset").Value, AnsweredBy.System)
                w.Dimensions("Frame Head Length").SetValueAndAnsweredBy(Math.Sqrt(windowset.Width ^ 2 + windowset.Dimensions("Overall Frame Pitch Offset").Value ^ 2), AnsweredBy.System)
                w.Dimensions("Frame Side Length").SetValueAndAnsweredBy(windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value, AnsweredBy.System)
                w.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(Math.Atan(windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width), AnsweredBy.System)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Classifies each window against the clip boundary, then sets its frame dimensions from the
    ''' slope of the clipped edge. Mulls are touched only when the overall dimensions are
    ''' incomplete.
    ''' </summary>
    Public Overridable Sub FillClipCorner(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[ClipCorner]>")
        Dim radius As Single
        Dim m2 As Mull
        Dim wd As AWindow
        ' Rise per unit of sloped run; it is computed before the positivity check. Height 60,
        ' short side 30, width 100 and head 40 give 30 / 60 = 0.5.
        Dim slope As Single = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value)
        Dim baseLength As Single

        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 And windowset.Dimensions("Overall Frame Head Length").Value > 0 Then
            For Each wd In windowset.Windows
                ' North: the flat head lies on the right, so the boundary is the set's right edge
                ' minus the head length. A window crossing it is clipped, one wholly left of it is
                ' lower-left, and one starting at or past it is upper-left. With StartX 0, width
                ' 100 and head 40 the boundary is 60, so a window from 50 to 100 is clipped.
                If windowset.Facing = FacingTypes.North Then
                    'Set the WindowType for Facing North
                    If wd.StartX < windowset.StartX + windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value Then
                        If wd.StartX + wd.Width > windowset.StartX + windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value Then
                            wd.WindowType = WindowTypes.ClippedRightTriangle
                        Else
                            wd.WindowType = WindowTypes.RectangularLowerLeft
                        End If
                    Else
                        wd.WindowType = WindowTypes.RectangularUpperLeft
                    End If
                Else
                    'Set the WindowType for Facing Not North
                    If wd.StartX + wd.Width > windowset.StartX + windowset.Dimensions("Overall Frame Head Length").Value Then
                        'Right Triangle
                        If wd.StartX < windowset.StartX + windowset.Dimensions("Overall Frame Head Length").Value Then
                            ' Mirrored for other facings: the boundary is the set's left edge plus
                            ' the head length, and the head lies on the left.
                            wd.WindowType = WindowTypes.ClippedRightTriangle
                        Else
                            wd.WindowType = WindowTypes.RectangularLowerLeft
                        End If
                    Else
                        wd.WindowType = WindowTypes.RectangularUpperLeft
                    End If
                End If
                ' Rise across the sloped run; when windowset.Width equals Overall Frame Width this
                ' is height minus short side (30 in the example), so the angle below becomes
                ' atan(slope).
                radius = slope * (windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value)
                Select Case wd.WindowType
                    Case WindowTypes.ClippedRightTriangle
                        wd.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.System)
                        If windowset.Facing = FacingTypes.North Then
                            ' The short side grows with the distance from the set's left edge: a
                            ' window at 50 gives 30 + 50 × 0.5 = 55. The head length keeps only
                            ' the part of the flat head inside the window, 40 − 0 = 40.
                            wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value + (wd.StartX - windowset.StartX) * slope, AnsweredBy.System)
                            ' Passes the new short side through the window's own change handler,
                            ' as both new and old dimension, before its head length is set.
                            wd.DimensionChangeLogic(wd.Dimensions("Frame Short Side"), wd.Dimensions("Frame Short Side"))
                            wd.Dimensions("Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Head Length").Value - (windowset.StartX + windowset.Width - wd.StartX - wd.Width), AnsweredBy.System)
                        Else
                            ' Mirrored: the rise is measured from the window's right edge to the
                            ' set's right edge, and the head loses whatever lies left of the
                            ' window.
                            wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value + (windowset.StartX + windowset.Width - wd.StartX - wd.Width) * slope, AnsweredBy.System)
                            wd.DimensionChangeLogic(wd.Dimensions("Frame Short Side"), wd.Dimensions("Frame Short Side"))
                            wd.Dimensions("Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Head Length").Value - (wd.StartX - windowset.StartX), AnsweredBy.System)
                        End If
                        ' Uses the rise over this window's own sloped run.
                        wd.Dimensions("Frame Pitched Head Length").SetValueAndAnsweredBy(Math.Sqrt((slope * (wd.Width - wd.Dimensions("Frame Head Length").Value)) ^ 2 + (wd.Width - wd.Dimensions("Frame Head Length").Value) ^ 2), AnsweredBy.System)
                        ' Every clipped window gets the same angle, taken from the overall shape
                        ' rather than from the window.
                        wd.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(Math.Atan(radius / (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value)), AnsweredBy.System)
                        'End assignment of frame dimensions
                    Case WindowTypes.RectangularUpperLeft
                        ' Windows wholly under the flat head take the full set height.
                        wd.Height = windowset.Height
                    Case WindowTypes.RectangularLowerLeft
                        ' The short side at the window's low edge is found as for clipped windows,
                        ' and the height adds the window width times the slope. A north window at
                        ' 0 with width 50 gets short side 30 and height 55. The head length is a
                        ' hypotenuse using the window's Height property minus its short side.
                        baseLength = CType(windowset.Dimensions("Overall Frame Short Side").Value, Single)
                        If windowset.Facing = FacingTypes.North Then
                            wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(baseLength + (wd.StartX - windowset.StartX) * slope, AnsweredBy.System)
                        Else
                            wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(baseLength + (windowset.StartX + windowset.Width - wd.StartX - wd.Width) * slope, AnsweredBy.System)
                        End If
                        wd.Dimensions("Frame Height").SetValueAndAnsweredBy(wd.Dimensions("Frame Short Side").Value + wd.Width * slope, AnsweredBy.System)
                        wd.Dimensions("Frame Head Length").SetValueAndAnsweredBy(Math.Sqrt((wd.Height - wd.Dimensions("Frame Short Side").Value) ^ 2 + wd.Width ^ 2), AnsweredBy.System)
                        ' Every lower-left window gets atan(0.5) ≈ 0.464 in the example.
                        wd.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(Math.Atan(slope), AnsweredBy.System)
                End Select
            Next
            ' Runs once, after every window has been classified and filled.
            CleanShortSideAfterFill(windowset)
        Else
            ' With any overall dimension missing, no window changes; mull heights are zeroed
            ' unless WindowsetsShareVMulls reports True.
            If Not WindowsetsShareVMulls(windowset) Then
                For Each m2 In windowset.mulls
                    m2.Height = 0
                Next
            End If
        End If
    End Sub
End Class
