' Validates and propagates edits to the dimensions of shaped windowsets: pentagon, octagon,
' quarter ellipse, quarter eyebrow and quarter round, some with a straight portion below the
' curve. Each routine receives the edited dimension twice, once holding the new value and once the
' old, together with the windowset. It then recalculates dependent dimensions, looked up by name
' in windowset.Dimensions, or refuses the edit by copying the old value back into the new
' dimension. A caller therefore learns whether an edit was kept by reading the new dimension after
' the call. Several routines end with a guard that keeps the overall frame height strictly above
' the frame short side, and some also set each window's height or short side from the windowset.
' The eyebrow routines set which dimensions are locked, and they hand radius checks and side
' lengths to ValidateRadius*, CalcMinRadius, CalcSide and CSCalcSide.
Imports System.Char
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Convert

Imports WeltaRia

Partial Public Class Library
    Inherits VSALibrary

#Region "Dimension Change Logic"


#Region "New Shapes"

    ''' <summary>
    ''' Calcs the frame short side or overall frame height when you change one of the 3 dimensions in a Pentagon Windowset
    ''' </summary>
    ''' <param name="NewDimension">The dimension that user just changed</param>
    ''' <param name="OldDimension">The dimension that user just changed, but with the old value</param>
    ''' <param name="windowset">Active Windowset</param>
    ''' 
    Public Sub DimensionChangeLogicPentagon(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        'Here, we are changing the height of the windowset and we want the short side of the pentagon (also the 
        'roof pitch, if it has one) to change, according to the ratio rule, if Overal Frame Width stays the same
        '(ie, if rectangle stays the same size) 
        Dim RoofPitchEntry As Dimension = Nothing
        ' Each reference stays Nothing when the windowset has no dimension of that name; the
        ' height and short side cases below check all three before using them.
        Dim FrameShortSide As Dimension
        Dim OverallFrameHeight As Dimension = Nothing
        Dim OverallFrameWidth As Dimension = Nothing
        Dim RoofPitch As Boolean
        ' RoofRatio is rise over run. For example, a rise of 6 and a run of 12 give 0.5: the
        ' sloped top climbs 0.5 for each unit of horizontal distance from the side to the peak,
        ' which sits at half the width.
        Dim RoofRatio As Single
        Dim NewShortSide As Single


        FrameShortSide = Nothing
        OverallFrameHeight = Nothing
        OverallFrameWidth = Nothing

        If Not (IsNothing(windowset.Dimensions("Overall Frame Short Side"))) Then
            FrameShortSide = windowset.Dimensions("Overall Frame Short Side")
        End If

        If Not (IsNothing(windowset.Dimensions("Overall Frame Height"))) Then
            OverallFrameHeight = windowset.Dimensions("Overall Frame Height")
        End If

        If Not (IsNothing(windowset.Dimensions("Overall Frame Width"))) Then
            OverallFrameWidth = windowset.Dimensions("Overall Frame Width")
        End If

        ' Here the entry is matched by DisplayName, while the Select below matches BackendName.
        ' When the user has just answered Yes, the run is reset to 12, so the rise is read as rise
        ' per 12 of run, including in the Roof Pitch Entry case below.
        If NewDimension.DisplayName = "Roof Pitch Entry" Then
            RoofPitchEntry = NewDimension
            If NewDimension.CurrentAnswer.DisplayName = "Yes" Then
                windowset.Dimensions("Roof Pitch Run").Value = 12
            End If
        ElseIf Not (IsNothing(windowset.Dimensions("Roof Pitch Entry"))) Then
            RoofPitchEntry = windowset.Dimensions("Roof Pitch Entry")
        End If
        ' RoofPitch becomes True only when three things hold: the entry answers Yes, the windowset
        ' holds a Roof Pitch Entry dimension, and the rise is positive. Otherwise the frame cases
        ' below treat the top as having no fixed slope.
        RoofPitch = False
        If Not (IsNothing(RoofPitchEntry)) Then
            ' The rise and run are shown only while the entry answers Yes and are hidden
            ' otherwise.
            If RoofPitchEntry.CurrentAnswer Is RoofPitchEntry.Answers("Yes") Then
                windowset.Dimensions("Roof Pitch Rise").Visible = True
                windowset.Dimensions("Roof Pitch Run").Visible = True
                If Not (IsNothing(windowset.Dimensions("Roof Pitch Entry"))) Then
                    If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
                        RoofPitch = True
                        RoofRatio = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                    End If
                End If
            Else
                windowset.Dimensions("Roof Pitch Rise").Visible = False
                windowset.Dimensions("Roof Pitch Run").Visible = False
            End If


        End If

        ' Every case keeps height = short side + (width / 2) * ratio, because the peak sits at
        ' half the width.
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                OverallFrameWidth = NewDimension
                If RoofPitch Then
                    ' With height 60, width 48 and ratio 0.5, the short side becomes 60 - 24 * 0.5
                    ' = 48. When the width is large enough to bring this to zero or below, the
                    ' short side keeps its value and the height grows instead.
                    NewShortSide = OverallFrameHeight.Value - (OverallFrameWidth.Value / 2 * RoofRatio)
                    If NewShortSide <= 0 Then
                        OverallFrameHeight.Value = FrameShortSide.Value + (OverallFrameWidth.Value / 2 * RoofRatio)
                    Else
                        FrameShortSide.Value = NewShortSide
                    End If
                End If
            Case "Overall Frame Height"
                If Not IsNothing(OverallFrameHeight) And Not IsNothing(OverallFrameWidth) And Not IsNothing(FrameShortSide) Then
                    OverallFrameHeight = NewDimension
                    If RoofPitch Then
                        ' With a fixed pitch the short side absorbs the whole height change. A
                        ' height too low to fit the slope over half the width is reverted to the
                        ' old height.
                        NewShortSide = OverallFrameHeight.Value - (OverallFrameWidth.Value / 2 * RoofRatio)
                        If NewShortSide <= 0 Then
                            OverallFrameHeight.Value = OldDimension.Value
                        Else
                            FrameShortSide.Value = NewShortSide
                        End If
                    ElseIf OverallFrameHeight.Value <= FrameShortSide.Value Then
                        Dim width As Single = OverallFrameWidth.Value / 2
                        RoofRatio = (OldDimension.Value - FrameShortSide.Value) / width
                        NewShortSide = OverallFrameHeight.Value - (OverallFrameWidth.Value / 2 * RoofRatio)
                        If NewShortSide <= 0 Then
                            OverallFrameHeight.Value = OldDimension.Value
                        Else
                            FrameShortSide.Value = NewShortSide
                        End If
                    End If
                End If

            Case "Overall Frame Short Side"
                If Not IsNothing(OverallFrameHeight) And Not IsNothing(OverallFrameWidth) And Not IsNothing(FrameShortSide) Then
                    FrameShortSide = NewDimension
                    If RoofPitch Then
                        ' With a pitch the height follows the short side: short side 40, width 48
                        ' and ratio 0.5 give a height of 40 + 12 = 52.
                        OverallFrameHeight.Value = FrameShortSide.Value + (OverallFrameWidth.Value / 2 * RoofRatio)
                    ElseIf FrameShortSide.Value >= OverallFrameHeight.Value Then
                        If (OldDimension.Value > 0) Then
                            RoofRatio = (OverallFrameHeight.Value - OldDimension.Value) / (OverallFrameWidth.Value / 2)
                            OverallFrameHeight.Value = FrameShortSide.Value + (OverallFrameWidth.Value / 2 * RoofRatio)
                        Else
                            FrameShortSide.Value = OldDimension.Value
                        End If
                    End If
                End If
            Case "Roof Pitch Entry"
                If Not IsNothing(windowset.Dimensions("Roof Pitch Run")) And Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) Then
                    If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                        windowset.Dimensions("Roof Pitch Rise").Visible = True
                        windowset.Dimensions("Roof Pitch Run").Visible = True
                        If Not IsNothing(OverallFrameHeight) And Not IsNothing(OverallFrameWidth) And Not IsNothing(FrameShortSide) Then
                            If FrameShortSide.Value > 0 And OverallFrameHeight.Value > 0 And OverallFrameWidth.Value > 0 Then
                                ' The rise is worked back from the current frame so that the pitch
                                ' matches it: run 12, height 60, short side 40 and width 48 give a
                                ' rise of 12 * 20 / 24 = 10.
                                windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value * (OverallFrameHeight.Value - FrameShortSide.Value) / (OverallFrameWidth.Value / 2)
                            End If
                        End If
                    Else
                        windowset.Dimensions("Roof Pitch Rise").Visible = False
                        windowset.Dimensions("Roof Pitch Run").Visible = False
                    End If
                End If
            Case "Roof Pitch Rise"
                If Not IsNothing(windowset.Dimensions("Roof Pitch Run")) And Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) Then
                    ' A rise of zero or less is reverted. Otherwise the new ratio reshapes the
                    ' frame in the same way as a width change: it lowers the short side or, when
                    ' that would reach zero, raises the height.
                    If NewDimension.Value <= 0 Then
                        NewDimension.Value = OldDimension.Value
                    Else
                        RoofRatio = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                        If Not IsNothing(OverallFrameHeight) And Not IsNothing(OverallFrameWidth) And Not IsNothing(FrameShortSide) Then
                            If OverallFrameWidth.Value > 0 And (FrameShortSide.Value > 0 Or OverallFrameHeight.Value > 0) Then
                                NewShortSide = OverallFrameHeight.Value - (OverallFrameWidth.Value / 2 * RoofRatio)
                                If NewShortSide <= 0 Then
                                    OverallFrameHeight.Value = FrameShortSide.Value + (OverallFrameWidth.Value / 2 * RoofRatio)
                                Else
                                    FrameShortSide.Value = NewShortSide
                                End If
                            End If
                        End If
                    End If
                End If
            Case "Roof Pitch Run"
                If Not IsNothing(windowset.Dimensions("Roof Pitch Run")) And Not IsNothing(windowset.Dimensions("Roof Pitch Rise")) Then
                    ' Works like the rise case, but the ratio is the stored rise over the new run,
                    ' so a longer run flattens the top and raises the short side.
                    If NewDimension.Value <= 0 Then
                        NewDimension.Value = OldDimension.Value
                    Else
                        If Not IsNothing(OverallFrameHeight) And Not IsNothing(OverallFrameWidth) And Not IsNothing(FrameShortSide) Then
                            If OverallFrameWidth.Value > 0 And (FrameShortSide.Value > 0 Or OverallFrameHeight.Value > 0) Then
                                RoofRatio = windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                                NewShortSide = OverallFrameHeight.Value - (OverallFrameWidth.Value / 2 * RoofRatio)
                                If NewShortSide <= 0 Then
                                    OverallFrameHeight.Value = FrameShortSide.Value + (OverallFrameWidth.Value / 2 * RoofRatio)
                                Else
                                    FrameShortSide.Value = NewShortSide
                                End If
                            End If
                        End If
                    End If
                End If
        End Select


        ' This final guard covers height and short side edits: when the height is not strictly
        ' above the short side, only the edited dimension reverts. Dimensions already recalculated
        ' in the cases above keep their new values.
        If windowset.Dimensions("Overall Frame Height") IsNot Nothing AndAlso windowset.Dimensions("Overall Frame Short Side") IsNot Nothing Then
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

    End Sub

    ''' <summary>
    ''' Keeps the frame height equal to the width when changes are made in an Octagon windowset
    ''' </summary>
    ''' <param name="NewDimension">The value the dimension has changed to.</param>
    ''' <param name="OldDimension">The dimension that was changed but holding the old value</param>
    ''' <param name="windowset">Active Windowset</param>
    Public Sub DimensionChangeLogicOctagon(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

        ' A zero or negative value for any dimension falls back to the old value before anything
        ' else happens.
        If NewDimension.Value <= 0 Then
            NewDimension.Value = OldDimension.Value
        End If

        ' Only a width edit, matched by DisplayName, is passed on: the height is copied from the
        ' width so the octagon stays as tall as it is wide. A height edit is not copied back to
        ' the width.
        If NewDimension.DisplayName = "Overall Frame Width" Then
            If NewDimension.Value > 0 Then
                windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Width").Value
            End If
        End If


    End Sub

    ''' <summary>
    ''' Keeps a quarter ellipse's minor radius in line with its width and its height above the frame
    ''' radius point offset. Edits that would leave no valid radius are refused, and the computed
    ''' radius is raised to the smallest minimum that any window allows.
    ''' </summary>
    Public Sub DimensionChangeLogicQuarterEllipse(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        ' SmallestRadius starts at 0, which the loop treats as not yet set. It ends as the least
        ' "min minor radius" among the windows that define one, or 0 when none does.
        Dim SmallestRadius As Single
        Dim win As Window
        ' FramePointOffset ends as the offset of the last window that defines one, or 0 when none
        ' does.
        Dim FramePointOffset As Single

        For Each win In windowset.Windows
            If win.SystemSettings("min minor radius") IsNot Nothing Then
                If SmallestRadius = 0 Or SmallestRadius > win.SystemSettings("min minor radius").Value Then
                    SmallestRadius = win.SystemSettings("min minor radius").Value
                End If
            End If
            If win.Dimensions("Frame Radius Point Offset") IsNot Nothing Then
                FramePointOffset = win.Dimensions("Frame Radius Point Offset").Value
            End If
        Next

        ' Dimensions are told apart by words in their DisplayName rather than by BackendName. A
        ' minor radius must stay below the height less the offset; otherwise the edit reverts.
        If InStr(NewDimension.DisplayName, "Minor") > 0 Then
            'This is the Minor Radius dimension
            If NewDimension.Value >= windowset.Height - FramePointOffset Then
                NewDimension.Value = OldDimension.Value
            End If
        Else
            ' A height edit must leave the height above the smallest allowed radius plus the
            ' offset; otherwise it is reverted.
            If InStr(NewDimension.DisplayName, "Height") > 0 Or InStr(NewDimension.DisplayName, "Tall") > 0 Then
                If NewDimension.Value <= SmallestRadius + FramePointOffset Then
                    NewDimension.Value = OldDimension.Value
                End If
            End If
            If windowset.Width = windowset.Height - FramePointOffset Then
                'You will come here if user is trying to add a side to a square wds. Don't allow it (cause divide by 0).
                'This should have been checked for, before user was even allowed to add a new side.
                NewDimension.Value = OldDimension.Value
            ElseIf windowset.Width > 0 And windowset.Height > 0 Then
                ' The radius is recalculated only when width and height are both positive. With h
                ' = height - offset and w = width, it is (sqrt(h^2 + w^2) - (w - h)) / 2 divided
                ' by cos(atan(h / w)), which equals w / sqrt(h^2 + w^2). Example: w 40 and h 30
                ' give (50 - 10) / 2 = 20, then 20 / 0.8 = 25.
                windowset.Dimensions("Overall Frame Minor Radius").Value = ((Math.Sqrt((windowset.Height - FramePointOffset) ^ 2 + windowset.Width ^ 2)) - (windowset.Width - windowset.Height + FramePointOffset)) / 2 / Math.Cos(Math.Atan((windowset.Height - FramePointOffset) / windowset.Width))
            End If
        End If

        ' The loop only tests whether any window defines a minimum. Each pass applies the same
        ' clamp of the overall minor radius up to SmallestRadius.
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each win In windowset.Windows
                If win.SystemSettings("min minor radius") IsNot Nothing Then
                    If windowset.Dimensions("Overall Frame Minor Radius").Value < SmallestRadius Then
                        windowset.Dimensions("Overall Frame Minor Radius").Value = SmallestRadius
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles a quarter ellipse over a straight rectangular portion. The curve's rise is height
    ''' minus short side, and the minor radius is recalculated from the width and that rise after
    ''' each accepted frame edit.
    ''' </summary>
    Public Sub DimensionChangeLogicQuarterEllipseAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim SmallestRadius As Single
        Dim win As Window
        Dim RectangularPortionHeight As Double
        Dim FullElipseHeight As Double
        Dim OldHeight As Single

        For Each win In windowset.Windows
            If win.SystemSettings("min minor radius") IsNot Nothing Then
                If SmallestRadius = 0 Or SmallestRadius > win.SystemSettings("min minor radius").Value Then
                    SmallestRadius = win.SystemSettings("min minor radius").Value
                End If
            End If
        Next

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                    ' With w = width and r = height - short side, this is (sqrt(w^2 + r^2) - (w -
                    ' r)) / 2, then scaled by sqrt(w^2 + r^2) / w. It gives the same value as the
                    ' plain quarter ellipse formula with r in place of h. Example: w 40 and r 30
                    ' give 20 * 50 / 40 = 25.
                    RectangularPortionHeight = ((Math.Sqrt((windowset.Width) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                    FullElipseHeight = RectangularPortionHeight * Math.Sqrt((windowset.Width) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / windowset.Width
                    windowset.Dimensions("Overall Frame Minor Radius").Value = CSng(FullElipseHeight)
                End If

            Case "Overall Frame Height"
                ' A height edit is kept only while the height stays above the short side. Each
                ' window then takes the new value as its Frame Height before the radius is
                ' recalculated.
                If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Short Side").Value Then
                    If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then

                        'resize and move the division jambs
                        Dim deltaV As Single
                        deltaV = (NewDimension.Value - OldHeight) / (windowset.NumberWide)
                        For Each win In windowset.Windows
                            win.Dimensions("Frame Height").Value = NewDimension.Value
                        Next
                        RectangularPortionHeight = ((Math.Sqrt((windowset.Width) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                        FullElipseHeight = RectangularPortionHeight * Math.Sqrt((windowset.Width) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / windowset.Width
                        windowset.Dimensions("Overall Frame Minor Radius").Value = CSng(FullElipseHeight)
                    End If
                Else
                    NewDimension.Value = OldDimension.Value
                End If
            Case "Overall Frame Short Side"
                ' When the height is not positive, a short side edit is neither checked nor passed
                ' on here. Otherwise an accepted edit recalculates the radius and copies the new
                ' short side to each window's Frame Short Side, and a short side at or above the
                ' height is reverted.
                If windowset.Dimensions("Overall Frame Height").Value > 0 Then
                    If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Short Side").Value Then
                        If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                            RectangularPortionHeight = ((Math.Sqrt((windowset.Width) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                            FullElipseHeight = RectangularPortionHeight * Math.Sqrt((windowset.Width) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / windowset.Width
                            windowset.Dimensions("Overall Frame Minor Radius").Value = CSng(FullElipseHeight)
                        End If

                        'resize and move the division jambs
                        For Each win In windowset.Windows
                            win.Dimensions("Frame Short Side").Value = NewDimension.Value
                        Next
                    Else
                        NewDimension.Value = OldDimension.Value
                    End If
                End If

        End Select

        ' This is the same final guard as for the pentagon: it reverts an edited height or short
        ' side when the height is not strictly above the short side.
        If windowset.Dimensions("Overall Frame Height") IsNot Nothing AndAlso windowset.Dimensions("Overall Frame Short Side") IsNot Nothing Then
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

    End Sub

    ''' <summary>
    ''' Handles a quarter eyebrow. It sets the lock state of the radius and height, sends width,
    ''' height and Standard Radius edits to ValidateRadiusQuarterEyebrow, and checks a direct radius
    ''' edit against CalcMinRadius.
    ''' </summary>
    Public Sub DimensionChangeLogicQuarterEyebrow(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim SinglePerimeterWithCallwidth As Boolean
        Dim win As Window
        Dim MinimumRadius As Single


        If windowset.Dimensions("Overall Frame Width") IsNot Nothing Then

            ' With GrowSize set, the radius is locked only for a single window whose Call Width is
            ' positive, and the height is unlocked. Without GrowSize, the radius is unlocked and
            ' the height's lock is left as it is.
            If windowset.GrowSize = True Then
                SinglePerimeterWithCallwidth = False
                If windowset.Windows.Count = 1 Then
                    If windowset.Windows.Item(0).Dimensions("Call Width") IsNot Nothing Then
                        If windowset.Windows.Item(0).Dimensions("Call Width").Value > 0 Then
                            SinglePerimeterWithCallwidth = True
                        End If
                    End If
                End If
                windowset.Dimensions("Overall Frame Radius").Locked = SinglePerimeterWithCallwidth
                windowset.Dimensions("Overall Frame Height").Locked = False
            Else
                windowset.Dimensions("Overall Frame Radius").Locked = False
            End If
        End If

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ValidateRadiusQuarterEyebrow(NewDimension, windowset)
            Case "Overall Frame Height"
                ValidateRadiusQuarterEyebrow(NewDimension, windowset)
            Case "Standard Radius"
                ValidateRadiusQuarterEyebrow(NewDimension, windowset)
            Case "Overall Frame Radius"
                ' The radius may not drop below the value CalcMinRadius returns for the current
                ' width and full height; a smaller value is reverted.
                MinimumRadius = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value)
                If windowset.Dimensions("Overall Frame Radius").Value < MinimumRadius Then
                    NewDimension.Value = OldDimension.Value
                End If
        End Select


        'If smart grid make sure you are not resizing any obscure lites
        For Each win In windowset.Windows
            ' After every edit, whichever dimension changed, each window's height is reset to the
            ' windowset height.
            win.Height = windowset.Height
        Next
    End Sub

    ''' <summary>
    ''' Handles an eyebrow over a straight portion, where the arc's rise is height minus short side.
    ''' Radius, short side and height are kept consistent through CalcMinRadius, CalcSide and
    ''' CSCalcSide, and ValidateRadiusQuarterEyebrowAboveSpringline runs after each adjustment.
    ''' </summary>
    Public Sub DimensionChangeLogicQuarterEyebrowAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim shortsidelength As Single
        Dim SinglePerimeterWithCallwidth As Boolean
        Dim win As Window
        Dim MinimumRadius As Single


        If windowset.Dimensions("Overall Frame Width") IsNot Nothing Then

            ' With GrowSize set, the height and radius are locked, and the short side is locked
            ' only for a single window with a positive Call Width. Otherwise the short side is
            ' unlocked and the radius stays locked.
            If windowset.GrowSize = True Then
                SinglePerimeterWithCallwidth = False
                If windowset.Windows.Count = 1 Then
                    If windowset.Windows.Item(0).Dimensions("Call Width") IsNot Nothing Then
                        If windowset.Windows.Item(0).Dimensions("Call Width").Value > 0 Then
                            SinglePerimeterWithCallwidth = True
                        End If
                    End If
                End If
                windowset.Dimensions("Overall Frame Short Side").Locked = SinglePerimeterWithCallwidth
                windowset.Dimensions("Overall Frame Radius").Locked = True
                windowset.Dimensions("Overall Frame Height").Locked = True
            Else
                windowset.Dimensions("Overall Frame Short Side").Locked = False
                windowset.Dimensions("Overall Frame Radius").Locked = True
            End If
        End If

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                    ' In this method shortsidelength holds the arc's rise (height minus short
                    ' side), not the short side itself. A rise greater than the width causes a new
                    ' short side from CSCalcSide, applied only when that value is positive.
                    shortsidelength = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
                    If shortsidelength > windowset.Dimensions("Overall Frame Width").Value Then
                        If CSCalcSide(windowset) > 0 Then
                            windowset.Dimensions("Overall Frame Short Side").Value = CSCalcSide(windowset)
                        End If
                    End If
                Else
                    ' When the height or short side is not positive, the rise comes from the
                    ' radius instead, as R - sqrt(R^2 - (w / 2)^2). Example: radius 50 and width
                    ' 60 give 50 - 40 = 10, so a height of 40 gives a short side of 30. When the
                    ' height does not exceed the rise, a positive short side sets the height to
                    ' short side + 10.
                    shortsidelength = windowset.Dimensions("Overall Frame Radius").Value - Math.Sqrt(windowset.Dimensions("Overall Frame Radius").Value ^ 2 - (windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2)
                    If windowset.Dimensions("Overall Frame Height").Value > shortsidelength Then
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - shortsidelength
                    Else
                        If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                            windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + shortsidelength
                        End If
                    End If
                End If

                ' Validation runs after the short side or height has been adjusted above, so it
                ' works on the updated frame.
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

            Case "Overall Frame Height"
                'If Smart Grid lite must stay in the same changing position therefore it is locked
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

                If windowset.Dimensions("Overall Frame Short Side") IsNot Nothing Then 'if you get a height change and this is set, then allow it because we are making the windowset taller
                    If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                        NewDimension.Value = OldDimension.Value 'this disallow short side equal overall height
                    End If
                End If
                ' When a positive Standard Radius exists, a height still at or below the short
                ' side gets a new short side from CalcSide; with a Standard Radius of zero or
                ' less, nothing further is done.
                If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
                    If windowset.Dimensions("Standard Radius").Value > 0 Then
                        If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                            windowset.Dimensions("Overall Frame Short Side").Value = CalcSide(windowset, GetWindowsetShape(windowset))
                        End If
                    End If
                Else
                    ' Without a Standard Radius dimension, a rise above the width or below zero
                    ' gets a new short side from CalcSide. Any other rise keeps the short side and
                    ' sets the radius to the minimum for that width and rise.
                    If windowset.Dimensions("Overall Frame Short Side").Value > 0 Or windowset.Dimensions("Overall Frame Radius").Value > 0 Then
                        shortsidelength = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value 'calculate a reference verticle line
                        If shortsidelength > windowset.Dimensions("Overall Frame Width").Value Or shortsidelength < 0 Then
                            windowset.Dimensions("Overall Frame Short Side").Value = CalcSide(windowset, GetWindowsetShape(windowset)) 'could fail if the height is very small and the width is very large  
                        Else
                            windowset.Dimensions("Overall Frame Radius").Value = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, shortsidelength)
                        End If
                    End If
                End If
            Case "Overall Frame Short Side"
                If windowset.Dimensions("Overall Frame Height") IsNot Nothing Then
                    If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                        NewDimension.Value = OldDimension.Value 'this disallow short side equal overall height
                    End If
                End If
                ' When a Standard Radius dimension exists, nothing beyond the validation below
                ' happens here. Without one, the same rise test as in the height case either
                ' reverts the edit or sets the radius to its minimum.
                If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
                    If windowset.Dimensions("Standard Radius").Value > 0 Then
                    End If
                Else
                    If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        shortsidelength = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value 'calculate a reference verticle line
                        If shortsidelength > windowset.Dimensions("Overall Frame Width").Value Or shortsidelength < 0 Then 'but if Smart grid and it was changed outside making the wds smaller, then shortsidelength < zero
                            NewDimension.Value = OldDimension.Value
                        Else
                            windowset.Dimensions("Overall Frame Radius").Value = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, shortsidelength) 'if not smart grid
                        End If
                    End If
                End If

                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

            Case "Standard Radius"
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

            Case "Overall Frame Radius"
                ' Unlike the plain eyebrow, the minimum radius here uses the arc's rise rather
                ' than the full height. Afterwards CalcSide recalculates the short side whether or
                ' not the radius edit was reverted.
                MinimumRadius = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value)
                If windowset.Dimensions("Overall Frame Radius").Value < MinimumRadius Then 'compare the new radius to min radius
                    NewDimension.Value = OldDimension.Value
                End If

                windowset.Dimensions("Overall Frame Short Side").Value = CalcSide(windowset, GetWindowsetShape(windowset))
        End Select

        'If smart grid make sure you are not resizing any obscure lites
        For Each win In windowset.Windows
            win.Height = windowset.Height
        Next

    End Sub

    ''' <summary>
    ''' Handles a quarter round over a straight portion. The arc's rise equals the width, less the
    ''' first window's Frame Radius Point Offset when the windowset is one window wide, so each case
    ''' keeps height = short side + width (- offset).
    ''' </summary>
    Public Sub DimensionChangeLogicQuarterRoundAboveSpringline(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim win As Window

        'determine the window perimeter given the 3 known vairables and the available short side

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ' A height above the width leaves room for a straight side, so the short side is
                ' derived from it: width 30, offset 2 and height 50 give 50 - 28 = 22 for a single
                ' window, or 50 - 30 = 20 for several. Otherwise a positive short side raises the
                ' height to fit the new width.
                If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Width").Value Then
                    If windowset.NumberWide = 1 Then
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - _
                        (windowset.Dimensions("Overall Frame Width").Value - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value)
                    Else
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - windowset.Dimensions("Overall Frame Width").Value
                    End If
                Else
                    If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        If windowset.NumberWide = 1 Then
                            windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value
                        Else
                            windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value
                        End If
                    End If
                End If
            Case "Overall Frame Height"
                'Restore the short side to a multiple of the radius until the overall height will not allow this
                If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Width").Value Then
                    ' A height edit that is accepted derives the short side the same way as a
                    ' width edit.
                    If windowset.NumberWide = 1 Then
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - _
                        (windowset.Dimensions("Overall Frame Width").Value - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value)
                    Else
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - windowset.Dimensions("Overall Frame Width").Value
                    End If
                Else
                    ' A height at or below the width is refused, then replaced by Width +
                    ' Short Side when both are positive. With one window wide, the point
                    ' offset is taken off this sum.
                    NewDimension.Value = OldDimension.Value
                    If Not IsNothing(windowset.Dimensions("Overall Frame Width")) And Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
                        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                            If windowset.NumberWide = 1 Then
                                NewDimension.Value = windowset.Dimensions("Overall Frame Width").Value + windowset.Dimensions("Overall Frame Short Side").Value - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value
                            Else
                                NewDimension.Value = windowset.Dimensions("Overall Frame Width").Value + windowset.Dimensions("Overall Frame Short Side").Value
                            End If
                        Else
                            NewDimension.Value = OldDimension.Value
                        End If
                    Else
                        NewDimension.Value = OldDimension.Value
                    End If
                End If
            Case "Overall Frame Short Side"
                ' While the width is positive, a short side edit moves the height by the same
                ' amount, and each window then takes the new windowset height. With a width of
                ' zero or less, nothing changes before the final guard.
                If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                    If windowset.NumberWide = 1 Then
                        windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value
                    Else
                        windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value
                    End If
                    'resize and move the division jambs
                    For Each win In windowset.Windows
                        win.Height = windowset.Height
                    Next
                End If
        End Select
        ' This final guard is shared with the other shapes that have a short side: an edited
        ' height or short side reverts when the height is not strictly above the short side.
        If windowset.Dimensions("Overall Frame Height") IsNot Nothing AndAlso windowset.Dimensions("Overall Frame Short Side") IsNot Nothing Then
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

    End Sub

#End Region

#End Region


End Class
