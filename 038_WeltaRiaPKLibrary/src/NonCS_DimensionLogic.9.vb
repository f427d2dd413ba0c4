' Reconciles a windowset's related dimensions after one of them is edited, with one overridable
' handler per frame shape. Each handler receives the edited dimension, a dimension holding its
' previous value, and the windowset. It writes a log line and then reads and writes the set's
' dimensions by backend name. An edit that is rejected is undone by writing the old value back,
' marked as system-answered. Values that depend on the edit, such as height, short side, rise or
' minor radius, are derived from it. The handlers do not call each other, and the triangle and
' pentagon handlers work out the current roof pitch before branching on which dimension changed.
Imports System.Math

Imports WeltaRia.PK3.Library

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary


#Region "Dimension Change Logic"
    ''' <summary>
    ''' HexagonDimensionChangeLogic
    ''' </summary>
    ''' <param name="NewDimension"></param>
    ''' <param name="OldDimension"></param>
    ''' <param name="windowset"></param>
    ''' <remarks></remarks>
    Overridable Sub DimensionChangeLogicHexagon(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        ' Width and height of the hexagon are tied by one factor k = 1 / (2 · Cos(a)) + Tan(a),
        ' where a is the fixed angle passed to Cos and Tan. Width is the value times k and height
        ' is the value divided by k, so the two formulas below are inverses of each other.
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Hexagon]>")
        ' A zero or negative entry is replaced by the previous value before anything is derived
        ' from it, so the width and height formulas never see a nonpositive input.
        If NewDimension.Value <= 0 Then
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
        End If
        ' Width is recomputed when it is still 0, or when the edited dimension's backend name
        ' contains "Height" and its value really changed. An unchanged height leaves an entered
        ' width alone. When width is 0, it is derived from whichever dimension was edited.
        If windowset.Dimensions("Overall Frame Width").Value = 0 Or (InStr(NewDimension.BackendName, "Height") > 0 And NewDimension.Value <> OldDimension.Value) Then
            windowset.Dimensions("Overall Frame Width").SetValueAndAnsweredBy(NewDimension.Value / (2 * Cos(0.5235987755982988)) + NewDimension.Value * Tan(0.5235987755982988), AnsweredBy.SystemAnswered)
        End If
        ' Window 0 mirrors the overall width on every call, even when nothing was recomputed.
        windowset.Windows(0).Dimensions("Frame Width").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value, AnsweredBy.SystemAnswered)

        ' you just changed the widthheight and the height is zero or =/=, so adjust
        If windowset.Dimensions("Overall Frame Height").Value = 0 Or (InStr(NewDimension.BackendName, "Width") > 0 And NewDimension.Value <> OldDimension.Value) Then
            ' This divides by the same factor k that the width formula multiplies by. An edited
            ' width W gives height W / k, which the width formula would turn back into W.
            windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(NewDimension.Value / (1 / (2 * Cos(0.5235987755982988)) + Tan(0.5235987755982988)), AnsweredBy.SystemAnswered)
        End If
        windowset.Windows(0).Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.SystemAnswered)
    End Sub

    ''' <summary>
    ''' IsoscelesTriangleDimensionChangeLogic
    ''' </summary>
    ''' <param name="NewDimension"></param>
    ''' <param name="OldDimension"></param>
    ''' <param name="windowset"></param>
    ''' <remarks></remarks>
    Overridable Sub DimensionChangeLogicIsoscelesTriangle(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        ' The triangle's height is the rise over half the width, height = (width / 2) · rise /
        ' run. Example: width 48 with rise 6 over run 12 gives pitch 0.5 and height 24 · 0.5 = 12.
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[IsoscelesTriangle]>")
        ' set a default value for pitch entry from the UDO
        Dim roofPitchEntry As Dimension = Nothing
        ' These locals start as the stored overall dimensions, and the matching case below swaps
        ' in NewDimension so the edited object itself is used.
        Dim windowsetOverallHeightDim As Dimension = windowset.Dimensions("Overall Frame Height")
        Dim windowsetOverallWidthDim As Dimension = windowset.Dimensions("Overall Frame Width")
        If String.Equals(NewDimension.BackendName, "Roof Pitch Entry") Then
            roofPitchEntry = NewDimension
            ' Turning pitch entry on resets the run to 12, so the rise back-solved in the Roof
            ' Pitch Entry case is expressed per 12 units of run.
            If String.Equals(NewDimension.CurrentAnswer.BackendName, "Yes") Then
                windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.SystemAnswered)
            End If
        Else
            roofPitchEntry = windowset.Dimensions("Roof Pitch Entry")
        End If

        ' The pitch is only used when entry is answered Yes and a positive rise exists; otherwise
        ' hasRoofPitchValue stays False and roofPitch stays 0.
        Dim hasRoofPitchValue As Boolean = False
        Dim roofPitch As Single
        If Not IsNothing(roofPitchEntry) Then
            If roofPitchEntry.CurrentAnswer Is roofPitchEntry.Answers("Yes") Then
                If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
                    hasRoofPitchValue = True
                    roofPitch = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                End If
            End If
        End If

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                windowsetOverallWidthDim = NewDimension
                ' With a known pitch, a width change drives the height toward (width / 2) · pitch.
                ' A height already within 0.0078125 of that target is left untouched.
                If hasRoofPitchValue Then
                    If Abs(windowsetOverallHeightDim.Value - (windowsetOverallWidthDim.Value / 2) * roofPitch) > 0.0078125 Then
                        windowset.TrackDimensionChange(windowsetOverallHeightDim, (windowsetOverallWidthDim.Value / 2) * roofPitch, AnsweredBy.SystemAnswered)
                    End If
                End If
            ' A height edit only rebinds the local; nothing else is derived from it in this
            ' handler.
            Case "Overall Frame Height"
                windowsetOverallHeightDim = NewDimension
            Case "Roof Pitch Entry"
                If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                    ' Entering pitch mode back-solves the rise from the current shape, rise = run
                    ' · height / (width / 2). Example: height 12, width 48 and run 12 give rise 12
                    ' · 12 / 24 = 6. The height is then locked because pitch and width now
                    ' determine it.
                    If windowsetOverallHeightDim.Value > 0 And windowsetOverallWidthDim.Value > 0 Then
                        windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy((windowset.Dimensions("Roof Pitch Run").Value * windowsetOverallHeightDim.Value) / (windowsetOverallWidthDim.Value / 2), AnsweredBy.SystemAnswered)
                    End If
                    windowset.Dimensions("Overall Frame Height").Locked = True
                Else
                    ' Any answer other than Yes unlocks the height so it can be entered again.
                    windowset.Dimensions("Overall Frame Height").Locked = False
                End If
            Case "Roof Pitch Rise"
                ' A nonpositive rise is put back to its old value, and the method exits without
                ' touching the height.
                If NewDimension.Value <= 0 Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                    Exit Sub
                End If
                ' The pitch is taken from the edited rise itself. The height is then retargeted as
                ' in the width case, but only when a width exists.
                roofPitch = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                If windowsetOverallWidthDim.Value > 0 Then
                    If Abs(windowsetOverallHeightDim.Value - (windowsetOverallWidthDim.Value / 2) * roofPitch) > 0.0078125 Then
                        windowset.TrackDimensionChange(windowsetOverallHeightDim, (windowsetOverallWidthDim.Value / 2) * roofPitch, AnsweredBy.SystemAnswered)
                    End If
                End If

            Case "Roof Pitch Run"
                ' Same guard as for the rise: a nonpositive run is reverted and nothing else
                ' changes.
                If NewDimension.Value <= 0 Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                    Exit Sub
                End If
                ' Changing the run keeps the visible slope: current height over half width gives
                ' the pitch, and the rise is scaled to the new run. Example: height 12, width 48
                ' and new run 24 give pitch 0.5 and rise 12.
                If windowsetOverallWidthDim.Value > 0 And windowsetOverallHeightDim.Value > 0 Then
                    roofPitch = windowsetOverallHeightDim.Value / (windowsetOverallWidthDim.Value / 2)
                    windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(roofPitch * NewDimension.Value, AnsweredBy.SystemAnswered)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Models a rectangle of height Short Side with a gable on top, so height − short side = (width
    ''' / 2) · pitch. Example: height 40, width 48 and pitch 0.5 give short side 40 − 12 = 28. Every
    ''' lookup is checked with IsNothing, because the code treats a dimension the set lacks as
    ''' Nothing.
    ''' </summary>
    Overridable Sub DimensionChangeLogicPentagon(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Pentagon]>")
        ' set a default value for pitch entry from the UDO
        Dim roofPitchEntry As Dimension = Nothing
        Dim shortSideDim As Dimension = Nothing
        Dim heightDim As Dimension = Nothing
        Dim widthDim As Dimension = Nothing

        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            shortSideDim = windowset.Dimensions("Overall Frame Short Side")
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            heightDim = windowset.Dimensions("Overall Frame Height")
        End If
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            widthDim = windowset.Dimensions("Overall Frame Width")
        End If

        If String.Equals(NewDimension.BackendName, "Roof Pitch Entry") Then
            roofPitchEntry = NewDimension
            ' As for the triangle, switching pitch entry on resets the run to 12 before the rise
            ' is back-solved.
            If String.Equals(NewDimension.CurrentAnswer.BackendName, "Yes") Then
                windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.SystemAnswered)
            End If
        ElseIf Not IsNothing(windowset.Dimensions("Roof Pitch Entry")) Then
            roofPitchEntry = windowset.Dimensions("Roof Pitch Entry")
        End If

        Dim hasRoofPitchValue As Boolean = False
        Dim roofPitch As Single
        If Not IsNothing(roofPitchEntry) Then
            ' The starting pitch comes from the stored rise and run; the rise and run cases
            ' recompute it from the edited value.
            If roofPitchEntry.CurrentAnswer Is roofPitchEntry.Answers("Yes") Then
                If Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) AndAlso Not IsNothing(windowset.Dimensions("Roof Pitch Run")) Then
                    If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
                        hasRoofPitchValue = True
                        roofPitch = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                    End If

                End If
            End If
        End If
        Dim newShortSide As Single


        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                widthDim = NewDimension
                If hasRoofPitchValue And Not IsNothing(heightDim) And Not IsNothing(shortSideDim) Then
                    ' A wider frame under a fixed pitch takes height away from the short side.
                    ' Example: height 40, pitch 0.5 and width 96 give short side 40 − 24 = 16.
                    ' Width 200 would give −10, so the height grows to short side + 50 instead.
                    newShortSide = heightDim.Value - (widthDim.Value / 2) * roofPitch
                    If newShortSide <= 0 Then
                        heightDim.SetValueAndAnsweredBy(shortSideDim.Value + (widthDim.Value / 2) * (roofPitch), AnsweredBy.SystemAnswered)
                    Else
                        shortSideDim.SetValueAndAnsweredBy(newShortSide, AnsweredBy.SystemAnswered)
                    End If
                End If
            Case "Overall Frame Height"
                If Not IsNothing(heightDim) And Not IsNothing(widthDim) And Not IsNothing(shortSideDim) Then ' make sure it's not nothing
                    ' heightDim is rebound only after the null checks, so the branches below work
                    ' on the edited object.
                    heightDim = NewDimension
                    If hasRoofPitchValue Then ' if there's a roof pitch present, everything else is adjusted, not this height.
                        newShortSide = heightDim.Value - (widthDim.Value / 2) * roofPitch
                        ' A height too low for the current pitch leaves no positive short side, so
                        ' the height edit is reverted.
                        If newShortSide <= 0 Then
                            heightDim.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                        Else
                            shortSideDim.SetValueAndAnsweredBy(newShortSide, AnsweredBy.SystemAnswered)
                        End If
                    Else ' no roof pitch present
                        ' Without a pitch, a height at or below the short side is resolved by
                        ' keeping the slope the frame had before the edit. Example: old height 40,
                        ' short side 28 and width 48 give pitch 12 / 24 = 0.5, so a new height of
                        ' 20 makes the short side 20 − 12 = 8.
                        If heightDim.Value <= shortSideDim.Value Then
                            roofPitch = (OldDimension.Value - shortSideDim.Value) / (widthDim.Value / 2) 'the new pitch value given the current dimensions
                            newShortSide = heightDim.Value - (widthDim.Value / 2) * roofPitch
                            If newShortSide <= 0 Then
                                heightDim.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                            Else
                                shortSideDim.SetValueAndAnsweredBy(newShortSide, AnsweredBy.SystemAnswered)
                            End If
                        End If
                    End If
                End If
            Case "Overall Frame Short Side"
                If Not IsNothing(heightDim) And Not IsNothing(widthDim) And Not IsNothing(shortSideDim) Then ' make sure it's not nothing
                    shortSideDim = NewDimension ' what's in the dimension box as a maybe value could very well not be the answer and we don't want to change it out
                    If hasRoofPitchValue Then
                        ' With a pitch, the short side drives the height toward short side +
                        ' (width / 2) · pitch, applied only beyond the 0.0078125 tolerance.
                        ' Example: short side 30, width 48 and pitch 0.5 target height 42.
                        If Abs(heightDim.Value - shortSideDim.Value - (widthDim.Value / 2) * roofPitch) > 0.0078125 Then
                            windowset.TrackDimensionChange(heightDim, shortSideDim.Value + (widthDim.Value / 2) * roofPitch, AnsweredBy.SystemAnswered)
                        End If
                    Else 'no roof pitch present
                        ' Without a pitch, only a short side that reaches the height needs action.
                        ' The old short side gives the slope, and the height is raised above the
                        ' new short side. Example: height 40, old short side 28 and width 48 give
                        ' pitch 0.5, so a new short side of 50 targets height 62.
                        If shortSideDim.Value >= heightDim.Value Then
                            If OldDimension.Value > 0 Then
                                roofPitch = (heightDim.Value - OldDimension.Value) / (widthDim.Value / 2)
                                If Abs(heightDim.Value - shortSideDim.Value - (widthDim.Value / 2) * roofPitch) > 0.0078125 Then
                                    windowset.TrackDimensionChange(heightDim, shortSideDim.Value + (widthDim.Value / 2) * roofPitch, AnsweredBy.SystemAnswered)
                                End If
                            Else
                                ' With no earlier positive short side there is no slope to keep,
                                ' so the edit is undone.
                                shortSideDim.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                            End If
                        End If
                    End If
                End If
            Case "Roof Pitch Entry"
                If Not IsNothing(windowset.Dimensions("Roof Pitch Run")) And Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) Then
                    If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                        If Not IsNothing(heightDim) And Not IsNothing(widthDim) And Not IsNothing(shortSideDim) Then
                            ' The rise is back-solved from the existing gable, rise = run ·
                            ' (height − short side) / (width / 2). Example: run 12, height 40,
                            ' short side 28 and width 48 give rise 6. Unlike the triangle, no
                            ' dimension is locked here.
                            If shortSideDim.Value > 0 And heightDim.Value > 0 And widthDim.Value > 0 Then
                                windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(windowset.Dimensions("Roof Pitch Run").Value * (heightDim.Value - shortSideDim.Value) / (widthDim.Value / 2), AnsweredBy.SystemAnswered)
                            End If
                        End If
                    End If
                End If
            Case "Roof Pitch Rise"
                If Not IsNothing(windowset.Dimensions("Roof Pitch Run")) And Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) Then
                    ' A nonpositive rise is restored without leaving the method, so the final
                    ' height and short side check after the Select still runs.
                    If NewDimension.Value <= 0 Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                    Else
                        roofPitch = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                        If Not IsNothing(heightDim) And Not IsNothing(widthDim) And Not IsNothing(shortSideDim) Then
                            ' This needs a positive width and either a positive short side or a
                            ' positive height. The short side is re-derived from the height, and
                            ' when the gable would take the whole height, the height is raised to
                            ' short side + (width / 2) · pitch instead.
                            If widthDim.Value > 0 And (shortSideDim.Value > 0 Or heightDim.Value > 0) Then
                                newShortSide = heightDim.Value - (widthDim.Value / 2) * roofPitch
                                If newShortSide <= 0 Then
                                    If Abs(heightDim.Value - shortSideDim.Value - (widthDim.Value / 2) * roofPitch) > 0.0078125 Then
                                        windowset.TrackDimensionChange(heightDim, shortSideDim.Value + (widthDim.Value / 2) * roofPitch, AnsweredBy.SystemAnswered)
                                    End If
                                Else
                                    shortSideDim.SetValueAndAnsweredBy(newShortSide, AnsweredBy.SystemAnswered)
                                End If
                            End If
                        End If
                    End If
                End If
            Case "Roof Pitch Run"
                If Not IsNothing(windowset.Dimensions("Roof Pitch Run")) And Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) Then
                    If NewDimension.Value <= 0 Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                    Else
                        If Not IsNothing(heightDim) And Not IsNothing(widthDim) And Not IsNothing(shortSideDim) Then
                            If widthDim.Value > 0 And (shortSideDim.Value > 0 Or heightDim.Value > 0) Then
                                ' The pitch uses the stored rise over the edited run, then follows
                                ' the same short-side-or-height rule as a rise change.
                                roofPitch = windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                                newShortSide = heightDim.Value - (widthDim.Value / 2) * roofPitch
                                If newShortSide <= 0 Then
                                    If Abs(heightDim.Value - shortSideDim.Value - (widthDim.Value / 2) * roofPitch) > 0.0078125 Then
                                        windowset.TrackDimensionChange(heightDim, shortSideDim.Value + (widthDim.Value / 2) * roofPitch, AnsweredBy.SystemAnswered)
                                    End If
                                Else
                                    shortSideDim.SetValueAndAnsweredBy(newShortSide, AnsweredBy.SystemAnswered)
                                End If
                            End If
                        End If
                    End If
                End If
        End Select

        ' Height must stay strictly above the short side. This check runs after the case logic, so
        ' it sees any derived values, and it reverts whichever of the two was edited if the rule
        ' is broken.
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) AndAlso Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ' if one is changed and the other is less than or equal, no matter what.
            If String.Equals(NewDimension.BackendName, "Overall Frame Height") AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
            End If
            If String.Equals(NewDimension.BackendName, "Overall Frame Short Side") AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
            End If
        End If
        ' For a custom-mulled set with a parent group, ForceCalculateStartYs is set on every call,
        ' whether or not any value changed.
        If windowset.CustomMulling AndAlso Not IsNothing(windowset.ParentWindowGroup) Then
            windowset.ParentWindowGroup.ForceCalculateStartYs = True
        End If
    End Sub

    Overridable Sub DimensionChangeLogicOctagon(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Octagon]>")

        ' A nonpositive entry of any dimension is restored first.
        If NewDimension.Value <= 0 Then
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
        End If
        ' changing the final width 
        If String.Equals(NewDimension.BackendName, "Overall Frame Width") Then
            ' Only a width edit drives the other axis: the height is set equal to the windowset's
            ' width, keeping the frame square. A height edit is not copied back to the width.
            If NewDimension.Value > 0 Then
                windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value, AnsweredBy.SystemAnswered)
            End If
        End If
    End Sub

    Overridable Sub DimensionChangeLogicQuarterEllipse(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim minRadius As Single
        Dim aWindow As AWindow
        Dim frameRadiusPointOffset As Single
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[QuarterEllipse]>")
        ' minRadius stays 0, so the lower bounds below reduce to the offset and to zero.
        minRadius = 0.0F

        ''TFS 2086
        ''This logic is added to detect Offset value from any of the window.
        ''User can not enter a value for Offset dimension on the window instead user should give an input for
        ''Offset dimension on the windowset.
        ''Once user gives a value for offset dimension then radius of the faceted segmental is automatically updated 
        ''with the offset value. 
        For Each aWindow In windowset.Windows
            ' When several windows carry an offset, the last one in the collection wins; with
            ' none, the offset stays 0.
            If IsNothing(aWindow.Dimensions("Frame Radius Point Offset")) = False Then
                frameRadiusPointOffset = aWindow.Dimensions("Frame Radius Point Offset").Value
            End If
        Next

        ' A minor radius edit must stay below the effective height, height minus offset, or it is
        ' reverted.
        If InStr(NewDimension.BackendName, "Minor") > 0 Then
            If NewDimension.Value >= (windowset.Height - frameRadiusPointOffset) Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
            End If
        Else
            ' Edits whose backend name contains Height or Tall must exceed minRadius plus the
            ' offset.
            If InStr(NewDimension.BackendName, "Height") > 0 Or InStr(NewDimension.BackendName, "Tall") > 0 Then
                If NewDimension.Value <= (minRadius + frameRadiusPointOffset) Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                End If
            End If
            ' When width equals the effective height the edit is reverted. Otherwise the minor
            ' radius is computed from width W and effective height H as (sqrt(H² + W²) − (W − H))
            ' / 2 / cos(atan(H / W)). Example: W 40 and H 30 give (50 − 10) / 2 = 20, and dividing
            ' by cos = 0.8 gives radius 25.
            If windowset.Width = (windowset.Height - frameRadiusPointOffset) Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
            ElseIf windowset.Width > 0 And windowset.Height > 0 Then
                windowset.Dimensions("Overall Frame Minor Radius").SetValueAndAnsweredBy(((Sqrt((((windowset.Height - frameRadiusPointOffset) ^ 2) + (windowset.Width) ^ 2)) - (windowset.Width - windowset.Height + frameRadiusPointOffset)) / 2) / (Cos(Atan((windowset.Height - frameRadiusPointOffset) / windowset.Width))), AnsweredBy.SystemAnswered)
            End If
        End If
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each aWindow In windowset.Windows
                ' The check does not use aWindow, so every pass applies the same floor of
                ' minRadius (0) to the overall minor radius. It runs only when both width and
                ' height are positive.
                If windowset.Dimensions("Overall Frame Minor Radius").Value < minRadius Then
                    windowset.Dimensions("Overall Frame Minor Radius").SetValueAndAnsweredBy(minRadius, AnsweredBy.SystemAnswered)
                End If
            Next
        End If
    End Sub

    Overridable Sub DimensionChangeLogicQuarterEllipseAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim tempX As Double
        Dim tempY As Double
        Dim tempHeight As Single
        Dim minHeight As Single
        Dim aWindow As AWindow
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[QuarterEllipseAboveSpringline]>")
        minHeight = 0.0F
        ' Each branch recomputes the minor radius from width W and rise R = height − short side.
        ' With d = sqrt(W² + R²) and x = (d − (W − R)) / 2, the radius is x · d / W. Example: W
        ' 30, height 50 and short side 10 give R 40, d 50, x 30 and radius 50.
        Select Case NewDimension.BackendName  'dimension changed!

            Case "Overall Frame Width"
                ' Requires positive height, short side and width; the positive width also keeps
                ' the division by W defined.
                If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 And windowset.Width > 0 Then
                    tempX = (Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                    tempY = (tempX * (Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)))) / windowset.Width
                    windowset.Dimensions("Overall Frame Minor Radius").SetValueAndAnsweredBy(tempY, AnsweredBy.SystemAnswered)

                End If
            Case "Overall Frame Height"
                ' A height that does not exceed the short side is reverted.
                If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Short Side").Value Then
                    If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        tempHeight = (NewDimension.Value - minHeight) / windowset.NumberWide
                        ' Each window's frame height is set to the new overall height before the
                        ' radius is recomputed.
                        For Each aWindow In windowset.Windows
                            aWindow.Dimensions("Frame Height").SetValueAndAnsweredBy(NewDimension.Value, AnsweredBy.SystemAnswered)
                        Next
                        tempX = (Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                        tempY = (tempX * (Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)))) / windowset.Width
                        windowset.Dimensions("Overall Frame Minor Radius").SetValueAndAnsweredBy(tempY, AnsweredBy.SystemAnswered)

                    End If
                Else
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                End If
            Case "Overall Frame Short Side"
                ' Short side edits are ignored while the height is still 0; otherwise the short
                ' side must stay below the height or it is reverted.
                If windowset.Dimensions("Overall Frame Height").Value > 0 Then
                    If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Short Side").Value Then
                        If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                            tempX = (Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                            tempY = (tempX * (Sqrt((windowset.Width ^ 2) + ((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)))) / windowset.Width
                            windowset.Dimensions("Overall Frame Minor Radius").SetValueAndAnsweredBy(tempY, AnsweredBy.SystemAnswered)
                        End If
                        ' Every window gets the new short side even when the width is 0 and the
                        ' radius was skipped.
                        For Each aWindow In windowset.Windows
                            aWindow.Dimensions("Frame Short Side").SetValueAndAnsweredBy(NewDimension.Value, AnsweredBy.SystemAnswered)
                        Next
                    Else
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                    End If
                End If

        End Select

        ' Same final rule as the pentagon, that height stays above the short side, checked after
        ' the case logic.
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) AndAlso Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ' if one is changed and the other is less than or equal, no matter what.
            If String.Equals(NewDimension.BackendName, "Overall Frame Height") AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
            End If
            If String.Equals(NewDimension.BackendName, "Overall Frame Short Side") AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
            End If
        End If

        ' force update the start ys if custom mulling
        If windowset.CustomMulling AndAlso Not IsNothing(windowset.ParentWindowGroup) Then
            windowset.ParentWindowGroup.ForceCalculateStartYs = True
        End If

    End Sub

    Overridable Sub DimensionChangeLogicQuarterEyebrow(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[QuarterEyebrow]>")
        Dim lockValue As Boolean
        Dim minRadius As Single
        Dim aWindow As AWindow

        ' Locks are reset on every call when the set has an overall width. In grow-size mode the
        ' radius is locked only for a single window with a positive Call Width, and the height is
        ' unlocked. Otherwise the radius is unlocked and the height lock is left as it is.
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            If windowset.GrowSize Then
                lockValue = False
                If windowset.Windows.Count = 1 Then
                    If (Not IsNothing(windowset.Windows(0).Dimensions("Call Width"))) AndAlso (windowset.Windows(0).Dimensions("Call Width").Value > 0) Then
                        lockValue = True
                    End If
                End If
                windowset.Dimensions("Overall Frame Radius").Locked = lockValue
                windowset.Dimensions("Overall Frame Height").Locked = False
            Else
                windowset.Dimensions("Overall Frame Radius").Locked = False
            End If
        End If


        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ' Width, height and Standard Radius edits are passed to
                ' ValidateRadiusQuarterEyebrow together with the windowset.
                ValidateRadiusQuarterEyebrow(NewDimension, windowset)

            Case "Overall Frame Height"
                ValidateRadiusQuarterEyebrow(NewDimension, windowset)

            Case "Standard Radius"
                ValidateRadiusQuarterEyebrow(NewDimension, windowset)

            Case "Overall Frame Radius"
                ' An entered radius must be at least the CalcMinRadius result for the current
                ' overall width and height; a smaller one is reverted.
                minRadius = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value)
                If windowset.Dimensions("Overall Frame Radius").Value < minRadius Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.SystemAnswered)
                End If
        End Select

        'Ensures that Frame Height of all windows is equal to the height of the window set
        For Each aWindow In windowset.Windows
            ' This runs on every call, after the case logic, so the windows take the set's height
            ' as it stands then.
            aWindow.Height = windowset.Height
        Next

    End Sub
#End Region

End Class
