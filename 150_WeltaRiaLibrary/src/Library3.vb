' Keeps a windowset's linked dimensions consistent after the user edits one of them, for four
' frame geometries: a pitched frame defined by width, height, short side, head length and a
' rise/run pitch; two arc tops whose minor radius is derived from width and height; and a
' radius-based top. Each routine gets the edited Dimension, the value before the edit and the
' windowset. It finds the related dimensions by name in windowset.Dimensions and writes the
' recomputed values straight back into them. An invalid entry is rejected by copying
' OldDimension.Value into NewDimension. The last three routines end by copying windowset.Height
' onto each window.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Partial Public Class Library
    Inherits VSALibrary
#Region " Dimension Utilities "
    ''' <summary>
    ''' Runs in one of three modes. Editing "Roof Pitch Entry" turns the rise/run fields on or off.
    ''' Otherwise, when pitch entry is "Yes" and a positive rise is known, the other frame
    ''' dimensions are solved from the pitch. When pitch entry is on but no rise is known yet,
    ''' out-of-range edits are reverted and the rise is computed once all four frame dimensions are
    ''' positive. With pitch entry off, only the range checks apply. A final guard keeps the height
    ''' above the short side.
    ''' </summary>
    Public Sub DimensionChangeLogicDoubleClipCorner(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim w, H, dYC As Single
        Dim iDCount As Integer
        Dim RoofPitchRise As Single
        ' Five slots for the edited-or-stored values of windowset.Dimensions(0) to (4), used for
        ' the rise formula further down.
        Dim dDim(4) As Single

        If NewDimension.BackendName = "Roof Pitch Entry" Then
            If NewDimension.CurrentAnswer.DisplayName = "Yes" Then
                windowset.Dimensions("Roof Pitch Rise").Visible = True
                windowset.Dimensions("Roof Pitch Run").Visible = True
                windowset.Dimensions("Roof Pitch Run").Value = 12
                RoofPitchRise = 0
                ' RoofPitchRise is reused here as a counter of how many of the first four
                ' windowset dimensions are positive.
                For iDCount = 0 To 3
                    If windowset.Dimensions(iDCount).Value > 0 Then
                        RoofPitchRise = RoofPitchRise + 1
                    End If
                Next iDCount
                ' A rise of -1 marks it as not computable because one of the four frame dimensions
                ' is not yet positive.
                If Not (RoofPitchRise = 4) Then
                    windowset.Dimensions("Roof Pitch Rise").Value = -1

                Else
                    ' Rise is run times the vertical drop of the sloped part, divided by the
                    ' horizontal run of one slope. For example, run 12, height 60, short side 40,
                    ' width 48 and head length 24 give 12 × 20 / 12 = 20.
                    windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value _
                            * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) _
                            / ((windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2)
                End If
            Else
                windowset.Dimensions("Roof Pitch Rise").Visible = False
                windowset.Dimensions("Roof Pitch Run").Visible = False
            End If

        Else
            ' The IsNothing test comes first because AndAlso short-circuits, so DisplayName is
            ' only read when an answer has been chosen.
            If Not (IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer)) AndAlso windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.DisplayName = "Yes" Then

                windowset.Dimensions("Roof Pitch Rise").Visible = True
                windowset.Dimensions("Roof Pitch Run").Visible = True

                ' Reads the rise from the edited dimension itself when that is what changed,
                ' because the stored rise may not hold the new value yet.
                If NewDimension.BackendName = "Roof Pitch Rise" Then
                    dYC = NewDimension.Value
                Else
                    dYC = windowset.Dimensions("Roof Pitch Rise").Value
                End If

                ' Only a positive rise lets the pitch be used to solve for other dimensions, and
                ' each formula below divides by the rise.
                If dYC > 0 Then
                    Select Case NewDimension.BackendName
                        Case "Overall Frame Width"
                            ' A width no longer than the head length leaves no room for the
                            ' slopes. Head length is zeroed first, so the short side below is
                            ' computed from the full new width.
                            If NewDimension.Value <= windowset.Dimensions("Overall Frame Head Length").Value Then
                                windowset.Dimensions("Overall Frame Head Length").Value = 0
                                windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value _
                                    - (NewDimension.Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 _
                                    * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                            Else
                                ' w is the horizontal run of one slope implied by the current
                                ' pitch and height difference. H is the vertical drop across one
                                ' slope for the new width.
                                w = windowset.Dimensions("Roof Pitch Run").Value _
                                    * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) _
                                    / windowset.Dimensions("Roof Pitch Rise").Value
                                H = (NewDimension.Value - windowset.Dimensions("Overall Frame Head Length").Value) _
                                     / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                                ' When either value is not positive, nothing is adjusted.
                                If (w <= 0) Or (H <= 0) Then
                                Else
                                    ' This prefers keeping the slope geometry by resizing the head
                                    ' length when both slopes fit in the new width. For example,
                                    ' run 12, rise 6, height 60, short side 48 give w = 24; a new
                                    ' width of 60 then gives head length 60 − 48 = 12. Otherwise
                                    ' the short side absorbs the change.
                                    If (w < NewDimension.Value / 2) Then
                                        windowset.Dimensions("Overall Frame Head Length").Value = NewDimension.Value - (2 * w)
                                    Else
                                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - H
                                    End If
                                End If
                            End If

                        ' H is the drop the current width and head length need at this pitch. If
                        ' the new height is taller than that drop, only the short side moves.
                        Case "Overall Frame Height"
                            H = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) _
                                / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                            If H < NewDimension.Value Then
                                windowset.Dimensions("Overall Frame Short Side").Value = NewDimension.Value - H
                            Else
                                ' Short side is set to 0 before the head length is recomputed, so
                                ' the slopes are taken to run the full new height.
                                If NewDimension.Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                                    windowset.Dimensions("Overall Frame Short Side").Value = 0
                                    windowset.Dimensions("Overall Frame Head Length").Value = windowset.Dimensions("Overall Frame Width").Value _
                                        - 2 * windowset.Dimensions("Roof Pitch Run").Value * (NewDimension.Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value

                                Else
                                    windowset.Dimensions("Overall Frame Head Length").Value = windowset.Dimensions("Overall Frame Width").Value _
                                        - 2 * windowset.Dimensions("Roof Pitch Run").Value * (NewDimension.Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value
                                End If

                            End If

                        ' H is the drop at the present width. w is the horizontal run needed to
                        ' fall from the height to the new short side.
                        Case "Overall Frame Short Side"
                            H = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) _
                                / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                            w = windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - NewDimension.Value) / windowset.Dimensions("Roof Pitch Rise").Value
                            ' A short side at or above the height raises the height by the amount
                            ' the short side grew beyond its stored value.
                            If NewDimension.Value >= windowset.Dimensions("Overall Frame Height").Value Then
                                windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Height").Value + NewDimension.Value _
                                    - windowset.Dimensions("Overall Frame Short Side").Value

                            Else
                                ' When the two slopes fit inside the width, the head length
                                ' shrinks to make room. Otherwise the height is raised to the new
                                ' short side plus the current drop.
                                If w < windowset.Dimensions("Overall Frame Width").Value Then
                                    windowset.Dimensions("Overall Frame Head Length").Value = windowset.Dimensions("Overall Frame Width").Value - (2 * w)
                                Else : windowset.Dimensions("Overall Frame Height").Value = NewDimension.Value + H
                                End If
                            End If

                        ' H is the drop produced by the slopes left beside the new head length.
                        Case "Overall Frame Head Length"
                            H = (windowset.Dimensions("Overall Frame Width").Value - NewDimension.Value) / 2 _
                                * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                            ' A head length that reaches the width is refused by restoring the
                            ' stored head length.
                            If NewDimension.Value >= windowset.Dimensions("Overall Frame Width").Value Then
                                NewDimension.Value = windowset.Dimensions("Overall Frame Head Length").Value
                            Else
                                ' The short side takes up the new drop if that drop is below the
                                ' height; otherwise the height grows to fit the drop above the
                                ' short side.
                                If H < windowset.Dimensions("Overall Frame Height").Value Then
                                    windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - H
                                Else
                                    windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + H
                                End If
                            End If

                        ' A new rise changes both the slope run w and the drop H. The head length
                        ' is adjusted first when w fits within half the width; otherwise the short
                        ' side is adjusted when H fits within the height; otherwise nothing
                        ' changes.
                        Case "Roof Pitch Rise"
                            w = windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / NewDimension.Value
                            H = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                            ' For example, run 12, height 60, short side 40 and a new rise of 10
                            ' give w = 24; with a width of 80 the head length becomes 80 − 48 =
                            ' 32.
                            If w < windowset.Dimensions("Overall Frame Width").Value / 2 Then
                                windowset.Dimensions("Overall Frame Head Length").Value = windowset.Dimensions("Overall Frame Width").Value - (2 * w)
                            ElseIf H < windowset.Dimensions("Overall Frame Height").Value Then
                                windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - H
                            End If

                        ' Same priority as for a rise edit, with the new run in place of the
                        ' stored one.
                        Case "Roof Pitch Run"
                            w = NewDimension.Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value
                            H = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                            If w < windowset.Dimensions("Overall Frame Width").Value / 2 Then
                                windowset.Dimensions("Overall Frame Head Length").Value = windowset.Dimensions("Overall Frame Width").Value - (2 * w)
                            ElseIf H < windowset.Dimensions("Overall Frame Height").Value Then
                                windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - H
                            End If
                    End Select
                Else

                    ' No usable rise yet: edits that would let the head length reach the width, or
                    ' the short side reach the height, are replaced by the windowset's stored
                    ' value for that same dimension.
                    Select Case NewDimension.BackendName
                        Case "Overall Frame Width"
                            If NewDimension.Value <= windowset.Dimensions("Overall Frame Head Length").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Width").Value
                            End If
                        Case "Overall Frame Height"
                            If NewDimension.Value <= windowset.Dimensions("Overall Frame Short Side").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Height").Value
                            End If
                        Case "Overall Frame Short Side"
                            If NewDimension.Value >= windowset.Dimensions("Overall Frame Height").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Short Side").Value
                            End If
                        Case "Overall Frame Head Length"
                            If NewDimension.Value >= windowset.Dimensions("Overall Frame Width").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Head Length").Value
                            End If
                    End Select
                    ' Counts the first four dimensions that are zero or negative. For the one
                    ' being edited, the new value is used, since the windowset entry may still
                    ' hold the old one.
                    RoofPitchRise = 0
                    For iDCount = 0 To 3
                        If windowset.Dimensions(iDCount).DisplayName = NewDimension.DisplayName Then
                            If NewDimension.Value <= 0 Then
                                RoofPitchRise = RoofPitchRise + 1
                            End If
                            dDim(iDCount) = NewDimension.Value
                        Else
                            If windowset.Dimensions(iDCount).Value <= 0 Then
                                RoofPitchRise = RoofPitchRise + 1
                            End If
                            dDim(iDCount) = windowset.Dimensions(iDCount).Value
                        End If

                    Next iDCount
                    ' After the loop iDCount is 4, so this compares the dimension at index 4 with
                    ' the edited one. Otherwise the run is read by name.
                    If windowset.Dimensions(iDCount).DisplayName = NewDimension.DisplayName Then
                        dDim(4) = NewDimension.Value
                    Else
                        dDim(4) = windowset.Dimensions("Roof Pitch Run").Value
                    End If
                    ' The rise is only filled in when none of the four values is zero or negative.
                    ' The formula has the same form as the one above: slot4 × (slot1 − slot2) /
                    ' ((slot0 − slot3) / 2).
                    If RoofPitchRise = 0 Then
                        windowset.Dimensions("Roof Pitch Rise").Value = dDim(4) * (dDim(1) - dDim(2)) / ((dDim(0) - dDim(3)) / 2)
                    End If
                End If
            Else
                ' With pitch entry off, the rise/run fields are hidden and only the same range
                ' checks as above are applied.
                windowset.Dimensions("Roof Pitch Rise").Visible = False
                windowset.Dimensions("Roof Pitch Run").Visible = False

                Select Case NewDimension.BackendName
                    Case "Overall Frame Width"
                        If NewDimension.Value <= windowset.Dimensions("Overall Frame Head Length").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Width").Value
                        End If
                    Case "Overall Frame Height"
                        If NewDimension.Value <= windowset.Dimensions("Overall Frame Short Side").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Height").Value
                        End If
                    Case "Overall Frame Short Side"
                        If NewDimension.Value >= windowset.Dimensions("Overall Frame Height").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Short Side").Value
                        End If
                    Case "Overall Frame Head Length"
                        If NewDimension.Value >= windowset.Dimensions("Overall Frame Width").Value Then : NewDimension.Value = windowset.Dimensions("Overall Frame Head Length").Value
                        End If
                End Select
            End If
        End If

        ' Final guard for every mode: the check reads the windowset's stored values, and an edit
        ' that leaves the height at or below the short side is undone with the previous value.
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
                If NewDimension.BackendName = "Overall Frame Height" Then
                    If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                        NewDimension.Value = OldDimension.Value
                    End If
                End If
                If NewDimension.BackendName = "Overall Frame Short Side" Then
                    If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                        NewDimension.Value = OldDimension.Value
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Collects the smallest "min minor radius" setting and a radius point offset from the windows.
    ''' It validates the edit against them, recomputes "Overall Frame Minor Radius" from the
    ''' windowset's width and height, raises that radius to the minimum if needed, and then copies
    ''' the height to all windows.
    ''' </summary>
    Public Sub DimensionChangeLogicEllipse(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim minMinorRadius As Single
        Dim win As Window
        Dim radiusPointOffset As Single
        ' minMinorRadius starts at 0, so the first window that has the setting supplies it and
        ' later windows can only lower it. The offset is taken from the last window that has
        ' "Frame Radius Point Offset".
        For Each win In windowset.Windows
            If Not (IsNothing(win.SystemSettings("min minor radius"))) AndAlso (minMinorRadius = 0 Or minMinorRadius > win.SystemSettings("min minor radius").Value) Then
                minMinorRadius = win.SystemSettings("min minor radius").Value
            End If
            If Not IsNothing(win.Dimensions("Frame Radius Point Offset")) Then
                radiusPointOffset = win.Dimensions("Frame Radius Point Offset").Value
            End If
        Next

        ' Any dimension whose display name contains "Minor" must stay below the height minus the
        ' offset.
        If InStr(NewDimension.DisplayName, "Minor") > 0 Then
            If NewDimension.Value >= windowset.Height - radiusPointOffset Then
                NewDimension.Value = OldDimension.Value
            End If
        Else
            ' A height entry must exceed the minimum minor radius plus the offset, so the radius
            ' can fit.
            If InStr(NewDimension.DisplayName, "Height") > 0 Or InStr(NewDimension.DisplayName, "Tall") > 0 Then
                If NewDimension.Value <= minMinorRadius + radiusPointOffset Then
                    NewDimension.Value = OldDimension.Value
                End If
            End If

            ' When half the width equals the height minus the offset, the edit is undone instead
            ' of being used to recompute the radius.
            If windowset.Width / 2 = windowset.Height - radiusPointOffset Then
                NewDimension.Value = OldDimension.Value
            Else
                If windowset.Width > 0 And windowset.Height > 0 Then
                    ' With a = width/2 and b = height − offset, the radius is (√(a² + b²) − (a −
                    ' b)) / 2 / cos(atan(b/a)). For example, width 80, height 35 and offset 5 give
                    ' a = 40 and b = 30, so (50 − 10) / 2 / 0.8 = 25.
                    windowset.Dimensions("Overall Frame Minor Radius").Value = (Math.Sqrt(Math.Pow((windowset.Height - radiusPointOffset), 2) + Math.Pow((windowset.Width / 2), 2)) _
                                                - (windowset.Width / 2 - windowset.Height + radiusPointOffset)) / 2 / Math.Cos(Math.Atan((windowset.Height - radiusPointOffset) / (windowset.Width / 2)))
                End If

            End If
        End If

        ' The computed radius is raised to the minimum only when a minimum was found and the
        ' windowset has a positive size.
        If windowset.Width > 0 And windowset.Height > 0 And minMinorRadius > 0 Then

            For Each win In windowset.Windows
                If Not IsNothing(win.SystemSettings("min minor radius")) _
                   Then
                    If windowset.Dimensions("Overall Frame Minor Radius").Value < minMinorRadius Then
                        windowset.Dimensions("Overall Frame Minor Radius").Value = minMinorRadius
                    End If
                End If
            Next
        End If

        ' Each window takes the windowset's height so all windows share it after the edit.
        For Each win In windowset.Windows
            win.Height = windowset.Height
        Next
    End Sub

    ''' <summary>
    ''' Like the ellipse routine, but it first pushes a new height or short side into the grid
    ''' windows. The minor radius uses the short side as the vertical offset. A radius below the
    ''' minimum undoes the edit instead of being raised.
    ''' </summary>
    Public Sub DimensionChangeLogicEllipseAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim minMinorRadius As Single
        Dim win As Window
        Dim radiusPointOffset As Single

        ' A positive height entry is copied onto each grid window only when GrowSize is off.
        If Not (windowset.GrowSize) Then
            If NewDimension.DisplayName = "Overall Frame Height" Then
                If NewDimension.Value > 0 Then

                    For Each win In windowset.WindowsGrid.Windows

                        win.Height = NewDimension.Value

                    Next
                End If
            End If
        End If


        ' A short side edit is copied into each grid window's "Frame Short Side" dimension.
        If NewDimension.DisplayName = "Overall Frame Short Side" Then

            For Each win In windowset.WindowsGrid.Windows
                win.Dimensions("Frame Short Side").Value = NewDimension.Value
            Next

        End If




        ' Same search as in the ellipse routine: the smallest "min minor radius" among the windows
        ' and the last window's radius point offset.
        For Each win In windowset.Windows
            If Not (IsNothing(win.SystemSettings("min minor radius"))) AndAlso (minMinorRadius = 0 Or minMinorRadius > win.SystemSettings("min minor radius").Value) Then
                minMinorRadius = win.SystemSettings("min minor radius").Value
            End If
            If Not IsNothing(win.Dimensions("Frame Radius Point Offset")) Then
                radiusPointOffset = win.Dimensions("Frame Radius Point Offset").Value
            End If
        Next

        If InStr(NewDimension.DisplayName, "Minor") > 0 Then
            If NewDimension.Value >= windowset.Height - radiusPointOffset Then
                NewDimension.Value = OldDimension.Value
            End If
        Else
            If InStr(NewDimension.DisplayName, "Height") > 0 Or InStr(NewDimension.DisplayName, "Tall") > 0 Then
                If NewDimension.Value <= minMinorRadius + radiusPointOffset Then
                    NewDimension.Value = OldDimension.Value
                End If
            End If

            ' These range checks still use the radius point offset, while the radius formula below
            ' uses the short side.
            If windowset.Width / 2 = windowset.Height - radiusPointOffset Then

                NewDimension.Value = OldDimension.Value

            Else
                If windowset.Width > 0 And windowset.Height > 0 Then
                    ' Same formula as the ellipse routine with b = height − short side. For
                    ' example, width 80, height 50 and short side 20 give a = 40 and b = 30, so
                    ' the radius is 25.
                    windowset.Dimensions("Overall Frame Minor Radius").Value = (Math.Sqrt(Math.Pow((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value), 2) + Math.Pow((windowset.Width / 2), 2)) _
                                                - (windowset.Width / 2 - windowset.Height + windowset.Dimensions("Overall Frame Short Side").Value)) / 2 / Math.Cos(Math.Atan((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) / (windowset.Width / 2)))
                End If

            End If
        End If

        ' A radius below the minimum rejects the edit rather than changing the radius.
        If windowset.Width > 0 And windowset.Height > 0 And minMinorRadius > 0 Then

            For Each win In windowset.Windows
                If Not IsNothing(win.SystemSettings("min minor radius")) _
                   Then
                    If windowset.Dimensions("Overall Frame Minor Radius").Value < minMinorRadius Then
                        NewDimension.Value = OldDimension.Value
                    End If
                End If
            Next
        End If

        For Each win In windowset.Windows
            win.Height = windowset.Height
        Next

        ' Same final guard as the pitched frame: the height must stay above the short side.
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
                If NewDimension.BackendName = "Overall Frame Height" Then
                    If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                        NewDimension.Value = OldDimension.Value
                    End If
                End If
                If NewDimension.BackendName = "Overall Frame Short Side" Then
                    If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                        NewDimension.Value = OldDimension.Value
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Locks the radius, and also the height when GrowSize is on, and forces the short side to 0.
    ''' After a width, height or radius edit it recomputes the other of height and radius. Each
    ''' recompute uses CSEyebrowCalcRadius or CSEyebrowCalcHeight when they return a positive value,
    ''' and CalcRadius or CalcHeight with the windowset's shape otherwise.
    ''' </summary>
    Public Sub DimensionChangeLogicEyebrow(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim win As Window
        Dim ShouldLockRadius As Boolean
        If Not (IsNothing(windowset.Dimensions("Overall Frame Width"))) Then
            ' In GrowSize mode both the radius and the height are locked; otherwise only the
            ' radius is.
            If windowset.GrowSize Then
                ShouldLockRadius = False
                If windowset.Windows.Count = 1 Then
                    If Not (IsNothing(windowset.Windows(0).Dimensions("Call Width"))) Then
                        If windowset.Windows(0).Dimensions("Call Width").Value > 0 Then ShouldLockRadius = True
                    End If
                End If
                windowset.Dimensions("Overall Frame Radius").Locked = True
                windowset.Dimensions("Overall Frame Height").Locked = True
            Else
                windowset.Dimensions("Overall Frame Radius").Locked = True
            End If
        End If
        ' This geometry has no short side, so it is kept at 0 whenever the dimension exists.
        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            windowset.Dimensions("Overall Frame Short Side").Value = 0
        End If
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                If windowset.Dimensions("Overall Frame Height").Value > 0 Then

                    ' With a known height, a half width greater than the height gives a radius to
                    ' solve for; otherwise the height is recomputed from the current radius.
                    If windowset.Dimensions("Overall Frame Width").Value / 2 > windowset.Dimensions("Overall Frame Height").Value Then

                        If CSEyebrowCalcRadius(windowset) > 0 Then
                            windowset.Dimensions("Overall Frame Radius").Value = CSEyebrowCalcRadius(windowset)
                        Else
                            windowset.Dimensions("Overall Frame Radius").Value = CalcRadius(windowset, GetWindowsetShape(windowset))
                        End If
                    Else
                        If CSEyebrowCalcHeight(windowset) > 0 Then
                            windowset.Dimensions("Overall Frame Height").Value = CSEyebrowCalcHeight(windowset)
                        Else
                            windowset.Dimensions("Overall Frame Height").Value = CalcHeight(windowset, GetWindowsetShape(windowset))
                        End If
                    End If
                ElseIf windowset.Dimensions("Overall Frame Radius").Value > 0 Then
                    If windowset.Dimensions("Overall Frame Radius").Value > windowset.Width / 2 Then
                        If CSEyebrowCalcHeight(windowset) > 0 Then
                            windowset.Dimensions("Overall Frame Height").Value = CSEyebrowCalcHeight(windowset)
                        Else
                            windowset.Dimensions("Overall Frame Height").Value = CalcHeight(windowset, GetWindowsetShape(windowset))
                        End If
                    End If
                End If


            ' A height entry is only accepted when it is below half the width, and then the radius
            ' is recomputed. Otherwise the previous value is restored.
            Case "Overall Frame Height"
                If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                    If windowset.Dimensions("Overall Frame Height").Value < windowset.Dimensions("Overall Frame Width").Value / 2 Then


                        If CSEyebrowCalcRadius(windowset) > 0 Then
                            windowset.Dimensions("Overall Frame Radius").Value = CSEyebrowCalcRadius(windowset)
                        Else
                            windowset.Dimensions("Overall Frame Radius").Value = CalcRadius(windowset, GetWindowsetShape(windowset))
                        End If
                    Else
                        NewDimension.Value = OldDimension.Value
                    End If
                End If

            ' A radius must exceed half the width to define this arc. Otherwise the edit is
            ' undone; when it passes, the height is recomputed from it.
            Case "Overall Frame Radius"
                If windowset.Dimensions("Overall Frame Radius").Value > windowset.Dimensions("Overall Frame Width").Value / 2 Then
                    If CSEyebrowCalcHeight(windowset) > 0 Then
                        windowset.Dimensions("Overall Frame Height").Value = CSEyebrowCalcHeight(windowset)
                    Else
                        windowset.Dimensions("Overall Frame Height").Value = CalcHeight(windowset, GetWindowsetShape(windowset))
                    End If
                Else
                    NewDimension.Value = OldDimension.Value
                End If
        End Select

        ' Each window takes the windowset's height after the edit.
        For Each win In windowset.Windows
            win.Height = windowset.Height
        Next

    End Sub



#End Region


End Class
