' Sizes clip-top, eyebrow and clip-corner window frames and keeps their linked dimensions
' consistent when one of them is edited. GetShortSidefromWidth is a fixed lookup from frame width
' and height to a short-side length. The ValidateRadius family decides which standard radius
' answers are visible, replaces the current answer when it is no longer allowed, and copies the
' chosen value into "Overall Frame Radius", or shows that dimension for custom entry.
' DimensionChangeLogicClipCorner runs after a clip-corner dimension changes: it moves height,
' short side or head length so that the roof slope is kept, and it reverts the edit when no legal
' position exists.
Imports System.Math
Imports ZALDETIA.CommonLibrary

Partial Public Class Library
    Inherits VSALibrary

#Region "Clip Top & Bullnose Logic"
    ''' <summary>
    ''' Two-level table lookup: the width picks a band and the height picks a row inside it. Bands
    ''' use strict "&lt;", so a value exactly on a boundary falls into the next band. Example: width
    ''' 30 and height 70 fall in the "&lt; 31.625" band and the "&lt; 84" row, which gives 34.125.
    ''' Every path assigns the result.
    ''' </summary>
    Public Function GetShortSidefromWidth(ByVal windowset As AWindowset) As Single
        Select Case windowset.Width
            ' Within each width band the three results differ by exactly 12 and 24, so each height
            ' row adds a fixed step to the band's base value.
            Case Is < 29.625
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 23.4375
                    Case Is < 84
                        GetShortSidefromWidth = 35.4375
                    Case Else
                        GetShortSidefromWidth = 59.4375
                End Select
            Case Is < 31.625
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 22.125
                    Case Is < 84
                        GetShortSidefromWidth = 34.125
                    Case Else
                        GetShortSidefromWidth = 58.125
                End Select
            Case Is < 33.625
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 18.1875
                    Case Is < 84
                        GetShortSidefromWidth = 30.1875
                    Case Else
                        GetShortSidefromWidth = 54.1875
                End Select
            Case Is < 35.625
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 17.5625
                    Case Is < 84
                        GetShortSidefromWidth = 29.5625
                    Case Else
                        GetShortSidefromWidth = 53.5625
                End Select
            Case Is < 37.625
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 16.9375
                    Case Is < 84
                        GetShortSidefromWidth = 28.9375
                    Case Else
                        GetShortSidefromWidth = 52.9375
                End Select
            Case Is < 41.625
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 13
                    Case Is < 84
                        GetShortSidefromWidth = 25
                    Case Else
                        GetShortSidefromWidth = 49
                End Select
            Case Is < 43.3125
                Select Case windowset.Height
                    Case Is < 60
                        GetShortSidefromWidth = 11.75
                    Case Is < 84
                        GetShortSidefromWidth = 23.75
                    Case Else
                        GetShortSidefromWidth = 47.75
                End Select
            ' From 43.3125 up there are only two height rows, so heights under 60 share the "< 84"
            ' value.
            Case Is < 45.3125
                Select Case windowset.Height
                    Case Is < 84
                        GetShortSidefromWidth = 19.875
                    Case Else
                        GetShortSidefromWidth = 43.875
                End Select
            Case Is < 47.3125
                Select Case windowset.Height
                    Case Is < 84
                        GetShortSidefromWidth = 19.125
                    Case Else
                        GetShortSidefromWidth = 43.125
                End Select
            Case Is < 51.3125
                Select Case windowset.Height
                    Case Is < 84
                        GetShortSidefromWidth = 18.625
                    Case Else
                        GetShortSidefromWidth = 42.625
                End Select
            Case Else
                Select Case windowset.Height
                    Case Is < 84
                        GetShortSidefromWidth = 14.0625
                    Case Else
                        GetShortSidefromWidth = 38.0625
                End Select
        End Select
    End Function
#End Region

    ''' <summary>
    ''' Picks a standard radius for the frame. Answers that are too small for the current width are
    ''' hidden. The current answer is replaced when it is hidden, missing, or a width dimension
    ''' changed. The radius change logic is then re-run so that dependent dimensions follow.
    ''' </summary>
    Public Sub ValidateRadius(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim Rad As Answer
        Dim stdR As Dimension
        Dim ow As Single
        Dim r As Single
        Dim doit As Boolean
        Dim NewDist As Single = 0

        ow = windowset.Dimensions("Overall Frame Width").Value
        r = windowset.Dimensions("Overall Frame Radius").Value

        ' Width and radius have already been read at this point. Without a "Standard Radius"
        ' dimension nothing is validated and no visibility is changed.
        If IsNothing(windowset.Dimensions("Standard Radius")) Then Exit Sub
        stdR = windowset.Dimensions("Standard Radius")

        For Each Rad In stdR.Answers
            ' With GrowSize, negative answers (the custom entry) are hidden. Positive answers up
            ' to half the width are also hidden, so ow 40 hides every radius of 20 or less. Zero,
            ' and negatives without GrowSize, stay visible.
            If windowset.GrowSize And Rad.FloatValue < 0 Then
                Rad.Visible = False
            ElseIf Rad.FloatValue <= (ow / 2) And Rad.FloatValue > 0 Then
                Rad.Visible = False
            Else
                Rad.Visible = True
            End If
        Next

        doit = False
        If Not IsNothing(stdR.CurrentAnswer) Then
            'current answer is not visible, we need to find a new one
            If Not stdR.CurrentAnswer.Visible Then
                doit = True
            ElseIf InStr(ChangedDimension.DisplayName, "Width") > 0 Then
                doit = True
            End If
        Else
            doit = True
        End If

        'If we have to change to a different radius
        If doit Then
            'find the visible answer closest to the old value
            For Each Rad In stdR.Answers
                If Rad.Visible Then
                    ' Zero means nothing has been picked yet, so the first visible answer is
                    ' taken. After that, an answer replaces it only if it is strictly closer to
                    ' the overall width. If the winner is not positive, the radius is left
                    ' unchanged.
                    If NewDist = 0 Or Abs(ow - NewDist) > Abs(ow - Rad.FloatValue) Then
                        NewDist = Rad.FloatValue
                    End If
                End If
            Next
            If NewDist > 0 Then
                r = NewDist
                ' Answers are looked up by the string form of their value, so the key must match
                ' CStr of the float exactly.
                stdR.CurrentAnswer = stdR.Answers(CStr(r))
                'run the change logic for the frame radius, which could be combo
                windowset.Dimensions("Overall Frame Radius").Value = r
                ' Both before and after logic get the radius dimension as its own old and new
                ' value, so the usual change handling runs for the value just written.
                BeforeWindowSetDimensionChangeLogic(windowset.Dimensions("Overall Frame Radius"), windowset.Dimensions("Overall Frame Radius"), windowset)
                AfterWindowSetDimensionChangeLogic(windowset.Dimensions("Overall Frame Radius"), windowset.Dimensions("Overall Frame Radius"), windowset)
            End If
        End If

        ' A negative standard value marks custom entry: the free radius field is shown. Otherwise
        ' the field is hidden and kept equal to the standard value.
        If stdR.Value < 0 Then 'custom
            windowset.Dimensions("Overall Frame Radius").Visible = True
        Else
            windowset.Dimensions("Overall Frame Radius").Visible = False
            windowset.Dimensions("Overall Frame Radius").Value = stdR.Value
        End If
    End Sub

    ''' <summary>
    ''' Eyebrow variant whose lower limit comes from CalcRadius for the windowset's shape. When a
    ''' drop-down list exists, the nearest allowed standard answer is chosen. Without the list, the
    ''' radius is simply set to the minimum.
    ''' </summary>
    Public Sub ValidateRadiusGothicEyebrow(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim Rad As Answer
        Dim MinR As Single
        Dim NewAns As Answer = Nothing
        ' Assigning Nothing to a Single gives 0, which the search below treats as "not yet
        ' chosen".
        Dim NewRad As Single = Nothing
        Dim doit As Boolean
        Dim ow As Single
        Dim r As Single

        ow = windowset.Dimensions("Overall Frame Width").Value

        ' Syncs the radius field with the drop-down first, so that r below already reflects a
        ' standard choice.
        If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
            If windowset.Dimensions("Std/Cust Radius Drop Down List").Value < 0 Then 'custom
                windowset.Dimensions("Overall Frame Radius").Visible = True
            Else 'standard radii
                windowset.Dimensions("Overall Frame Radius").Visible = False
                windowset.Dimensions("Overall Frame Radius").Value = windowset.Dimensions("Std/Cust Radius Drop Down List").Value
            End If
        End If
        r = windowset.Dimensions("Overall Frame Radius").Value

        ' With no positive width or height the minimum cannot be computed, and visibility and
        ' radius are left untouched.
        If ow > 0 And windowset.Height > 0 Then
            MinR = CalcRadius(windowset, GetWindowsetShape(windowset))

            If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
                For Each Rad In windowset.Dimensions("Std/Cust Radius Drop Down List").Answers
                    ' Here radii equal to the minimum are hidden too ("<="), unlike the quarter
                    ' eyebrow methods, which hide only radii strictly below it.
                    If Rad.FloatValue <= MinR And Rad.FloatValue > 0 Then
                        Rad.Visible = False
                    Else
                        Rad.Visible = True
                    End If
                Next

            End If

            doit = False
            If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
                If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List").CurrentAnswer) Then
                    If windowset.Dimensions("Std/Cust Radius Drop Down List").CurrentAnswer.Visible = False Then
                        doit = True 'if the CurAns is NOT visible
                    End If
                End If
            End If

            ' Any width or height edit re-picks the radius. Otherwise a re-pick happens only when
            ' the current answer is hidden or the radius fell below the minimum.
            If (InStr(ChangedDimension.DisplayName, "Width") > 0 Or InStr(ChangedDimension.DisplayName, "Height") > 0) Then
                doit = True 'if width, height were changed
            ElseIf r < MinR Then
                doit = True 'if the current value is now too small
            End If

            If doit Then
                'make sure we have a visible radius to change to
                If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
                    ' A drop-down value of zero or less (custom) skips the re-pick, so a custom
                    ' radius is kept even when it is below the minimum.
                    If windowset.Dimensions("Std/Cust Radius Drop Down List").Value > 0 Then 'standard radii
                        'find the visible answer closest to the old value
                        For Each Rad In windowset.Dimensions("Std/Cust Radius Drop Down List").Answers
                            If Rad.Visible Then
                                ' Picks the visible answer nearest the minimum radius, not the old
                                ' radius, and records the Answer object together with its value.
                                If NewRad = 0 Or Abs(MinR - NewRad) > Abs(MinR - Rad.FloatValue) Then NewRad = Rad.FloatValue : NewAns = Rad
                            End If
                        Next
                        If NewRad > 0 Then
                            r = NewRad
                        End If
                        ' When no visible answer was found, the "Custom" answer is selected and r
                        ' keeps its previous value.
                        If IsNothing(NewAns) Then
                            windowset.Dimensions("Std/Cust Radius Drop Down List").CurrentAnswer = windowset.Dimensions("Std/Cust Radius Drop Down List").Answers("Custom")
                        Else
                            windowset.Dimensions("Std/Cust Radius Drop Down List").CurrentAnswer = NewAns
                        End If
                        windowset.Dimensions("Overall Frame Radius").Value = r
                    End If
                Else
                    ' Without a drop-down list the radius always snaps to the computed minimum.
                    windowset.Dimensions("Overall Frame Radius").Value = MinR
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Above-springline eyebrow: no standard list is involved, and the radius is reset to
    ''' CalcMinRad when needed.
    ''' </summary>
    Public Sub ValidateRadiusGothicEyebrowAboveSpringline(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim MinR As Single
        Dim doit As Boolean
        Dim r As Single
        Dim ow As Single

        ow = windowset.Dimensions("Overall Frame Width").Value
        r = windowset.Dimensions("Overall Frame Radius").Value

        If ow > 0 And windowset.Height > 0 Then
            MinR = CalcMinRad(windowset)

            doit = False
            ' A change to width, height or short side always resets the radius to the minimum,
            ' even when the current radius was larger. Other changes reset it only when it is
            ' below the minimum.
            If (InStr(ChangedDimension.DisplayName, "Width") > 0 Or InStr(ChangedDimension.DisplayName, "Height") > 0 Or _
                InStr(ChangedDimension.DisplayName, "Short Side") > 0) Then
                doit = True
            ElseIf r < MinR Then
                doit = True
            End If

            If doit Then
                windowset.Dimensions("Overall Frame Radius").Value = MinR
            End If
        End If

    End Sub

    ''' <summary>
    ''' Quarter eyebrow: the minimum radius comes from CSCalcRadius when that is positive, otherwise
    ''' from CalcMinRadius of width and height. The minimum then filters the "Standard Radius"
    ''' answers and drives the choice of a replacement.
    ''' </summary>
    Public Sub ValidateRadiusQuarterEyebrow(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim Rad As Answer
        Dim MinR As Single
        Dim doit As Boolean
        Dim NewDist As Single = 0

        ' MinR stays 0 when width or height is not positive, and then no answer is hidden below.
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
            If CSCalcRadius(windowset) > 0 Then
                MinR = CSCalcRadius(windowset)
            Else
                MinR = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value)
            End If
        End If

        'hide all the radii that are smaller than the min and visibly show the radii that are allowed for this window
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            For Each Rad In windowset.Dimensions("Standard Radius").Answers
                ' Only answers strictly below the minimum are hidden, so a radius equal to MinR is
                ' still offered.
                If Rad.FloatValue < MinR And Rad.FloatValue > 0 Then
                    Rad.Visible = False
                Else
                    Rad.Visible = True
                End If
            Next
        End If

        doit = False
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If Not IsNothing(windowset.Dimensions("Standard Radius").CurrentAnswer) Then
                If windowset.Dimensions("Standard Radius").CurrentAnswer.Visible = False Then
                    doit = True 'if the CurAns is NOT visible
                End If
            End If
        Else
            If InStr(ChangedDimension.DisplayName, "Width") > 0 Then
                doit = True 'if width changed
            End If
        End If

        'only doit is standard radius exists and has a value > 0 OR in the Standard Radius dim doesnt exist and the GothicEyebrow dim has a value > 0
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            ' A standard value of zero or less (custom or none) cancels the re-pick, so a custom
            ' entry is never overwritten.
            If Not (windowset.Dimensions("Standard Radius").Value > 0) Then doit = False
        Else
            ' And binds tighter than Or: a change whose name contains "Width" sets the radius
            ' alone, while a "Height" change also needs both dimensions to be positive.
            If InStr(ChangedDimension.DisplayName, "Width") > 0 Or InStr(ChangedDimension.DisplayName, "Height") > 0 And _
                (windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0) Then
                windowset.Dimensions("Overall Frame Radius").Value = MinR
            End If
        End If

        If doit And Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            'make sure we have a visible radius to change to

            'find the visible answer closest to the old value
            For Each Rad In windowset.Dimensions("Standard Radius").Answers
                If Rad.Visible Then
                    ' Finds the visible value nearest MinR, with zero as the "none yet" marker.
                    ' The second loop then selects the first answer carrying that exact value.
                    If NewDist = 0 Or Abs(MinR - NewDist) > Abs(MinR - Rad.FloatValue) Then
                        NewDist = Rad.FloatValue
                    End If
                End If
            Next
            If NewDist > 0 Then
                For Each Rad In windowset.Dimensions("Standard Radius").Answers
                    If Rad.FloatValue = NewDist Then
                        windowset.Dimensions("Standard Radius").CurrentAnswer = Rad
                        Exit For
                    End If
                Next
            End If
        End If

        'hide the radius dim unless both cur and std dims are either zero or negative
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            ' A positive standard value is copied into the radius field, which is hidden. A zero
            ' or negative one leaves the field's visibility as it was.
            If windowset.Dimensions("Standard Radius").Value > 0 Then
                windowset.Dimensions("Overall Frame Radius").Value = windowset.Dimensions("Standard Radius").Value
                windowset.Dimensions("Overall Frame Radius").Visible = False
            End If
        Else
            windowset.Dimensions("Overall Frame Radius").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the quarter eyebrow, but the minimum radius uses the rise above the short side
    ''' (height minus short side) in place of the full height.
    ''' </summary>
    Public Sub ValidateRadiusQuarterEyebrowAboveSpringline(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim Rad As Answer
        Dim MinR As Single
        Dim doit As Boolean
        Dim NewDist As Single = 0

        ' All three dimensions must be positive, otherwise MinR stays 0 and every radius remains
        ' visible. Example: height 60 and short side 40 pass 20 as the height argument.
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And _
           windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
            MinR = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value)
        End If

        'hide all the radii that are smaller than the min and visibly show the radii that are allowed for this window
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            For Each Rad In windowset.Dimensions("Standard Radius").Answers
                If Rad.FloatValue < MinR And Rad.FloatValue > 0 Then
                    Rad.Visible = False
                Else
                    Rad.Visible = True
                End If
            Next
        End If

        doit = False
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If Not IsNothing(windowset.Dimensions("Standard Radius").CurrentAnswer) Then
                If windowset.Dimensions("Standard Radius").CurrentAnswer.Visible = False Then
                    doit = True 'if the CurAns is NOT visible
                End If
            End If
        Else
            If InStr(ChangedDimension.DisplayName, "Width") > 0 Then
                doit = True 'if width changed
            End If
        End If

        'only doit is standard radius dim exists and has a value > 0 OR in the Standard Radius dim doesnt exist and the QuarterEyebrow dim has a value > 0
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            ' A non-positive standard value cancels the re-pick, as in the quarter eyebrow method.
            If Not (windowset.Dimensions("Standard Radius").Value > 0) Then doit = False
        Else
            If InStr(ChangedDimension.DisplayName, "Width") > 0 Or InStr(ChangedDimension.DisplayName, "Height") > 0 And _
                (windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0) Then
                windowset.Dimensions("Overall Frame Radius").Value = MinR
            End If
        End If

        If doit And Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            'make sure we have a visible radius to change to

            'find the visible answer closest to the old value
            For Each Rad In windowset.Dimensions("Standard Radius").Answers
                If Rad.Visible Then
                    If NewDist = 0 Or Abs(MinR - NewDist) > Abs(MinR - Rad.FloatValue) Then
                        NewDist = Rad.FloatValue
                    End If
                End If
            Next
            If NewDist > 0 Then
                For Each Rad In windowset.Dimensions("Standard Radius").Answers
                    If Rad.FloatValue = NewDist Then
                        windowset.Dimensions("Standard Radius").CurrentAnswer = Rad
                        Exit For
                    End If
                Next
            End If
        End If

        'hide the radius dim unless both cur and std dims are either zero or negative
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            ' Only a positive standard value overrides and hides the radius field.
            If windowset.Dimensions("Standard Radius").Value > 0 Then
                windowset.Dimensions("Overall Frame Radius").Value = windowset.Dimensions("Standard Radius").Value
                windowset.Dimensions("Overall Frame Radius").Visible = False
            End If
        Else
            windowset.Dimensions("Overall Frame Radius").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clip-corner change handler. The frame has width w, height h, short side ss and head length
    ''' hl, and the sloped edge falls (h - ss) over a run of (w - hl). When Roof Pitch Entry is
    ''' "Yes" with a positive rise (Lock), edits move the other dimensions so that rise/run stays
    ''' fixed. Otherwise only illegal moves are corrected.
    ''' </summary>
    Public Sub DimensionChangeLogicClipCorner(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim dim8, idim As Dimension
        Dim IsRoofPitchLock As Boolean
        Dim curPitch As Single
        Dim h As Single
        Dim Lock As Boolean
        Dim RoofR As String
        Dim RoofRun As String
        Dim x As Integer
        Dim CalcDim As String = Nothing
        Dim ssDIM, hDIM, wDIM, hlDIM As Dimension
        Dim ssval As Single
        Dim dWval As Single
        Dim newh As Single

        ssDIM = Nothing
        hDIM = Nothing
        wDIM = Nothing
        hlDIM = Nothing
        dim8 = Nothing

        RoofR = "Roof Pitch Rise"
        RoofRun = "Roof Pitch Run"

        'If the new dim is less than or equal to zero then we set to the old dim
        If NewDimension.Value <= 0 Then
            ' A non-positive edit is reverted to the old value before any geometry is computed.
            NewDimension.Value = OldDimension.Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ssDIM = windowset.Dimensions("Overall Frame Short Side")
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            hDIM = windowset.Dimensions("Overall Frame Height")
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            wDIM = windowset.Dimensions("Overall Frame Width")
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Head Length")) Then
            hlDIM = windowset.Dimensions("Overall Frame Head Length")
        End If

        'If move changedim to dim8
        If NewDimension.DisplayName = "Roof Pitch Entry" Then
            dim8 = NewDimension
            ' When roof pitch entry is switched on, run is fixed to 12, so the rise reads as a
            ' pitch per 12.
            If NewDimension.CurrentAnswer.DisplayName = "Yes" Then
                windowset.Dimensions("Roof Pitch Run").Value = 12
            End If
        Else 'set to dim8
            dim8 = windowset.Dimensions("Roof Pitch Entry")
        End If
        'we have dim8

        Lock = False
        'isRoof pitch
        If dim8.CurrentAnswer Is dim8.Answers("Yes") Then
            ' Lock holds only when pitch entry is "Yes" and a positive rise exists. curPitch is
            ' the vertical drop per unit of horizontal run, for example rise 6 and run 12 give
            ' 0.5.
            If windowset.Dimensions(RoofR).Value > 0 Then
                Lock = True
                curPitch = windowset.Dimensions(RoofR).Value / windowset.Dimensions(RoofRun).Value
            End If
            windowset.Dimensions(RoofR).Visible = True
            windowset.Dimensions(RoofRun).Visible = True
        Else
            windowset.Dimensions(RoofR).Visible = False
            windowset.Dimensions(RoofRun).Visible = False
        End If

        IsRoofPitchLock = False
        dWval = 0
        ' dWval is used here as a counter. For each keyword it counts every dimension whose
        ' display name contains it and whose value is positive. The total reaches 4 only when
        ' exactly four such matches exist over all keywords, as when ss, h, w and hl are each set
        ' once.
        For x = 1 To 4
            If x = 1 Then CalcDim = "Width"
            If x = 2 Then CalcDim = "Height"
            If x = 3 Then CalcDim = "Short"
            If x = 4 Then CalcDim = "Head"
            For Each idim In windowset.Dimensions
                If InStr(idim.DisplayName, CalcDim) > 0 And idim.Value > 0 Then
                    dWval += 1
                ElseIf idim.DisplayName = NewDimension.DisplayName Then
                    If InStr(NewDimension.DisplayName, CalcDim) > 0 And NewDimension.Value > 0 Then
                        dWval += 1
                    End If
                End If
            Next
        Next

        'if no move, 4 dims will be valid (ss,h,w,hl)
        If dWval = 4 Then
            IsRoofPitchLock = True
        End If

        ' These reads expect all four dimensions to be present. ssval is the vertical drop and
        ' dWval the horizontal run, for example h 48, ss 36, w 30 and hl 18 give 12 and 12.
        ssval = hDIM.Value - ssDIM.Value 'delh
        dWval = wDIM.Value - hlDIM.Value ' delw

        If IsRoofPitchLock Then
            'lock dim8
            Select Case NewDimension.DisplayName
                Case "Overall Frame Width"
                    wDIM = NewDimension
                    If Lock Then
                        'new one below will be h' and won't touch h
                        If OldDimension.Value - hlDIM.Value < wDIM.Value Then
                            hlDIM.Value = wDIM.Value - (OldDimension.Value - hlDIM.Value)
                        Else
                            If hlDIM.Value < wDIM.Value Then
                                'then use roof pitch to move dims (w,h)
                                dWval = wDIM.Value - hlDIM.Value 'del b/t width, hl
                                ' Otherwise the drop for the recomputed run is taken from h and
                                ' written to the short side. If that would not be positive, h is
                                ' raised instead by ss + run * pitch.
                                newh = hDIM.Value - dWval * curPitch
                                If newh <= 0 Then
                                    h = ssDIM.Value + dWval * curPitch
                                    hDIM.Value = h
                                    'setting hDIM will set ss
                                Else
                                    ssDIM.Value = newh
                                End If
                            Else
                                wDIM.Value = OldDimension.Value
                            End If
                        End If
                    Else
                        'check to see if h move illegally
                        If hlDIM.Value < wDIM.Value Then

                        Else
                            ' Without a lock, a width that reaches hl is accepted when hl can
                            ' shift to keep the old run. If not, the width is reverted.
                            If OldDimension.Value - hlDIM.Value < wDIM.Value Then
                                'then new one below will be h' and won't touch h
                                hlDIM.Value = wDIM.Value - (OldDimension.Value - hlDIM.Value)
                            Else
                                wDIM.Value = OldDimension.Value
                            End If
                        End If
                    End If
                Case "Overall Frame Height"
                    hDIM = NewDimension
                    If Lock Then
                        ' Locked: the new height keeps the slope by moving the short side to h -
                        ' run * pitch. Example: h 50, run 12 and pitch 0.5 give ss 44.
                        newh = hDIM.Value - dWval * curPitch
                        If newh <= 0 Then
                            'check to see if w,hl move illegally, then slightly move hl
                            Dim newhl As Single = 0
                            'legal place for hl is "h' for hl" & "h' for h"
                            newhl = wDIM.Value - (hDIM.Value - ssDIM.Value) * (windowset.Dimensions(RoofRun).Value / windowset.Dimensions(RoofR).Value)
                            If newhl > 0 And newhl < wDIM.Value Then
                                hlDIM.Value = newhl
                            Else
                                hDIM.Value = OldDimension.Value
                            End If
                        Else
                            ssDIM.Value = newh
                        End If
                    Else
                        ' Unlocked: the height only matters when it drops to or below the short
                        ' side. The slope is taken from the old height, for example old h 48, ss
                        ' 36 and run 12 give 1, so a new h of 30 puts ss at 18.
                        If hDIM.Value <= ssDIM.Value Then
                            'need to find new slope
                            curPitch = (OldDimension.Value - ssDIM.Value) / dWval
                            newh = hDIM.Value - (wDIM.Value - hlDIM.Value) * curPitch
                            If newh <= 0 Then
                                hDIM.Value = OldDimension.Value
                            Else
                                ssDIM.Value = newh
                            End If
                        End If
                    End If
                Case "Overall Frame Short Side"
                    ssDIM = NewDimension
                    ' This check is always true inside the locked block.
                    If IsRoofPitchLock Then
                        If Lock Then
                            'both lock and new, just move ss to maintain roof pitch by adjusting h
                            hDIM.Value = ssDIM.Value + dWval * curPitch
                        Else
                            If ssDIM.Value < hDIM.Value Then

                            Else
                                'use h move to adjust'
                                curPitch = (hDIM.Value - OldDimension.Value) / dWval
                                If OldDimension.Value > 0 Then
                                    hDIM.Value = ssDIM.Value + dWval * curPitch
                                Else
                                    ssDIM.Value = OldDimension.Value
                                End If
                            End If
                        End If
                    End If
                Case "Overall Frame Head Length"
                    hlDIM = NewDimension
                    ' Head length must stay strictly between 0 and the width, otherwise it is
                    ' reverted.
                    If hlDIM.Value >= wDIM.Value Or hlDIM.Value <= 0 Then
                        hlDIM.Value = OldDimension.Value
                    Else
                        If Lock Then
                            'need to adjust h with roof pitch
                            newh = hDIM.Value - (wDIM.Value - hlDIM.Value) * curPitch
                            If newh < hDIM.Value And newh > 0 Then
                                ssDIM.Value = newh
                            Else
                                hDIM.Value = ssDIM.Value + (wDIM.Value - hlDIM.Value) * curPitch
                            End If
                        End If
                    End If
                Case "Roof Pitch Entry"
                    If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                        windowset.Dimensions(RoofR).Visible = True
                        windowset.Dimensions(RoofRun).Visible = True
                        'change R['] to maintain slope
                        If ssDIM.Value > 0 And hDIM.Value > 0 And wDIM.Value > 0 Then
                            ' Turning pitch entry on derives a rise that matches the current
                            ' geometry: run * drop / horizontal run. Example: 12 * 12 / 12 gives
                            ' 12.
                            windowset.Dimensions(RoofR).Value = (windowset.Dimensions(RoofRun).Value * ssval) / dWval
                        End If
                    Else
                        windowset.Dimensions(RoofR).Visible = False
                        windowset.Dimensions(RoofRun).Visible = False
                    End If
                Case "Roof Pitch Rise"
                    If NewDimension.Value <= 0 Then
                        NewDimension.Value = OldDimension.Value
                    Else
                        ' A new rise changes the pitch and then ss, or h, as in the locked height
                        ' case. hl is then recomputed so that the horizontal run equals drop /
                        ' pitch, which keeps the four dimensions consistent with the entered
                        ' pitch.
                        curPitch = NewDimension.Value / windowset.Dimensions(RoofRun).Value
                        If wDIM.Value > 0 And (ssDIM.Value > 0 Or hDIM.Value > 0) Then
                            newh = hDIM.Value - dWval * curPitch
                            If newh <= 0 Then
                                'adjust h
                                hDIM.Value = ssDIM.Value + dWval * curPitch
                            Else
                                ssDIM.Value = newh
                            End If
                            'adjust the half length to stay in bound'
                            hlDIM.Value = wDIM.Value - (hDIM.Value - ssDIM.Value) / curPitch
                        End If
                    End If
                Case "Roof Pitch Run"
                    If NewDimension.Value <= 0 Then
                        NewDimension.Value = OldDimension.Value
                    Else
                        'Set Run
                        If wDIM.Value > 0 And (ssDIM.Value > 0 Or hDIM.Value > 0) Then
                            ' Same as a rise change, but the pitch is recomputed from the new run
                            ' with the existing rise.
                            curPitch = windowset.Dimensions(RoofR).Value / NewDimension.Value
                            newh = hDIM.Value - dWval * curPitch
                            If newh <= 0 Then
                                'adjust h
                                hDIM.Value = ssDIM.Value + dWval * curPitch
                            Else
                                ssDIM.Value = newh
                            End If
                            'adjust the half length to stay in bound'
                            hlDIM.Value = wDIM.Value - (hDIM.Value - ssDIM.Value) / curPitch
                        End If
                    End If
            End Select
        End If

        'dont allow change to make ss>h
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) AndAlso Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ' This final guard runs whether or not the lock block ran. It matches by BackendName
            ' and reverts any height or short-side edit that would leave the short side at or
            ' above the height.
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

End Class
