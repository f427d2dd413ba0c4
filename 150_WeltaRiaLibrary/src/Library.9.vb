Imports System.Math

Partial Public Class Library
    Inherits VSALibrary
#Region " Window Programming for 24 Library "
    ''' <summary>
    ''' Handles one edited dimension of a right triangle unit. When Roof Pitch Entry is Yes and a
    ''' rise above zero is set, the frame height is kept at slope times width. Writes go straight
    ''' into the windowset's dimensions.
    ''' </summary>
    Public Sub DimensionChangeLogicRightTriangle(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

        ' This routine sets generic logic for a simple right triangle unit.  These dimensions
        ' may be overriden by vendor specific logic if necessary.

        Dim Hypotenuse As Dimension = windowset.Dimensions("Overall Frame Height")
        ' Hypotenuse and Base refer to the windowset's own dimensions. The cases below that assign
        ' NewDimension to them only change what the local names point at; they do not copy a
        ' value.
        Dim Base As Dimension = windowset.Dimensions("Overall Frame Width")

        ' Hide Roof-pitch previx dimensions by default.
        windowset.Dimensions("Roof Pitch Rise").Visible = False
        ' Hidden first so that every path that does not find a Yes answer leaves the pitch
        ' controls hidden.
        windowset.Dimensions("Roof Pitch Run").Visible = False

        ' If the first affected dimension is Roof-pitch entry,
        ' and if the new answer for Roof-pitch entry is Yes,
        ' then set the roof pitch run to the default value of 12.
        Dim ThisRoofPitchDim As Dimension
        If NewDimension.DisplayName = "Roof Pitch Entry" Then
            ThisRoofPitchDim = NewDimension
            If NewDimension.CurrentAnswer.DisplayName = "Yes" Then
                ' Run defaults to 12, so rise is read as units of rise per 12 of run. For example,
                ' rise 6 gives slope 6 / 12 = 0.5.
                windowset.Dimensions("Roof Pitch Run").Value = 12
            End If
        Else
            ' Because some other dimension is changing, get the current answer for Roof
            ' pitch entry from the window.
            ThisRoofPitchDim = windowset.Dimensions("Roof Pitch Entry")
        End If

        ' Set the pitch-control flag based on the roof-pitch entry answer.
        Dim RoofPitchEntered As Boolean = False
        ' PitchSlope stays 0 unless a rise above zero was found. RoofPitchEntered is the guard
        ' that says it is usable.
        Dim PitchSlope As Single

        ' If Roof Pitch Entry was answered Yes in the window,
        ' unlock the roof pitch rise and run controls
        If ThisRoofPitchDim.CurrentAnswer Is ThisRoofPitchDim.Answers("Yes") Then
            windowset.Dimensions("Roof Pitch Rise").Visible = True
            windowset.Dimensions("Roof Pitch Run").Visible = True
            ' If the rise value has been entered, or if it is changing,
            ' set the required flag and calculate the slope of the roof-pitch.
            If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
                RoofPitchEntered = True
                ' For example, rise 6 and run 12 give 0.5. A 48 wide frame then gets a height of
                ' 24.
                PitchSlope = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
            End If
        Else
            ' If Roof Pitch is not yes, re-LOCK the pitch prefix controls.
            windowset.Dimensions("Roof Pitch Rise").Visible = False
            windowset.Dimensions("Roof Pitch Run").Visible = False
        End If

        ' Perform dimension logic for right triangles 
        Select Case NewDimension.DisplayName

            Case "Overall Frame Width"
                Base = NewDimension
                ' Width edit: the height follows the width only while a pitch is in force.
                ' Otherwise the width is taken as it is and nothing else moves.
                If RoofPitchEntered Then
                    ' If the slope was determined earlier based on the pitch input,
                    ' apply the pitch to determine the hypotenuseneuse here
                    Hypotenuse.Value = PitchSlope * Base.Value

                End If

            ' Height edit: nothing else is recalculated. The local name is pointed at the edited
            ' dimension only.
            Case "Overall Frame Height"
                ' Hypotenuseeuse dimension is passive.
                ' Set the internal value accordingly.
                Hypotenuse = NewDimension

            Case "Roof Pitch Entry"
                If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                    ' If Roof Pitch Entry was answered Yes in the window,
                    ' unlock the roof pitch rise and run controls,
                    ' and try to set the roof pitch rise and hypotenuseneuse.
                    windowset.Dimensions("Roof Pitch Rise").Visible = True
                    windowset.Dimensions("Roof Pitch Run").Visible = True

                    ' Both sizes must be above zero before the rise is worked back as run * height
                    ' / width. For example, 12 * 24 / 48 = 6.
                    If Hypotenuse.Value > 0 And Base.Value > 0 Then
                        ' If the base and hypotenuseeuse are already set,
                        ' set roof pitch rise based on the base, run, and hypotenuseeuse.
                        windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value * Hypotenuse.Value / Base.Value
                    End If

                    ' Lock the overall frame height as the controlling diemsnion.
                    windowset.Dimensions("Overall Frame Height").Locked = True

                Else
                    ' If Roof Pitch is not yes, re-lock the pitch prefix controls.
                    windowset.Dimensions("Overall Frame Height").Locked = False
                    windowset.Dimensions("Roof Pitch Rise").Visible = False
                    windowset.Dimensions("Roof Pitch Run").Visible = False
                End If

            ' Rise edit: a rise of zero or less is refused by putting the old value back. A
            ' positive rise recalculates the height once a width is known.
            Case "Roof Pitch Rise"
                ' do not allow the value to be changed to non-numeric or undetermined states
                If NewDimension.Value <= 0 Then
                    NewDimension.Value = OldDimension.Value

                Else
                    ' Calculate the slope for the internal control logic for the remaining dimensions.
                    PitchSlope = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value

                    ' With no width yet, only the slope is taken and no size changes.
                    If Base.Value > 0 Then
                        ' Adjust the roof pitch offset to match the changing roof-pitch
                        Hypotenuse.Value = Base.Value * PitchSlope
                    End If
                End If

            ' Run edit: zero or less is refused, the same as for rise. Unlike the rise case, the
            ' height is recalculated only when both width and height are already above zero.
            Case "Roof Pitch Run"
                ' do not allow the value to be changed to non-numeric or undetermined states
                If NewDimension.Value <= 0 Then
                    NewDimension.Value = OldDimension.Value

                Else
                    ' Calculate the slope for the overall frame dimensions.
                    If Base.Value > 0 And Hypotenuse.Value > 0 Then
                        PitchSlope = windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value

                        ' Apply the new slope to the hypotenuseeuse
                        Hypotenuse.Value = Base.Value * PitchSlope
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Handles one edited dimension of a trapezoid. Height is the tall side and Overall Frame Short
    ''' Side the short side, so the slope is (Height - TopSide) / Width. While a pitch is in force,
    ''' the difference is kept at Width * slope.
    ''' </summary>
    Public Sub DimensionChangeLogicTrapezoid(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

        ' This routine sets generic logic for a simple trapezoid unit.  These dimensions
        ' may be overriden by vendor specific logic if necessary.

        Dim pitchControlFlag As Boolean

        ' Define the names for control dimensions for pitch
        Dim RoofPitchEntryString = "Roof Pitch Rise"
        Dim RoofPitchRunString = "Roof Pitch Run"

        ' Hide Side-pitch prefix dimensions by default.
        If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then

            ' An answer of Nothing leaves visibility as it was. Any answer other than "No" shows
            ' the pitch controls.
            If windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.DisplayName = "No" Then
                windowset.Dimensions(RoofPitchEntryString).Visible = False
                windowset.Dimensions(RoofPitchRunString).Visible = False

            Else
                windowset.Dimensions(RoofPitchEntryString).Visible = True
                windowset.Dimensions(RoofPitchRunString).Visible = True

            End If

        End If

        ' These locals refer to the windowset's dimensions, and assigning NewDimension below only
        ' points them elsewhere.
        Dim TopSide As Dimension = windowset.Dimensions("Overall Frame Short Side")
        Dim Height As Dimension = windowset.Dimensions("Overall Frame Height")
        Dim Width As Dimension = windowset.Dimensions("Overall Frame Width")
        Dim HeadLength As Dimension = windowset.Dimensions("Overall Frame Head Length")

        ' If the first affected dimension is Roof-pitch entry,
        ' and if the new answer for roof pitch entry is Yes,
        ' then set the roof pitch run to the default of 12.
        Dim ThisRoofPitchDim As Dimension
        If NewDimension.DisplayName = "Roof Pitch Entry" Then
            ThisRoofPitchDim = NewDimension
            If NewDimension.CurrentAnswer.DisplayName = "Yes" Then
                ' Run defaults to 12 here as well, so rise is per 12 of run.
                windowset.Dimensions("Roof Pitch Run").Value = 12
            End If
        Else
            ' Because some other dimension is changing, get the current answer for Roofpitch
            ' pitch entry from the window. 
            ThisRoofPitchDim = windowset.Dimensions("Roof Pitch Entry")
        End If

        ' Set the pitch-control flag based on the pitch entered answer.
        Dim PitchEntered As Boolean = False
        Dim roofPitchSlope As Single

        ' If Pitch-entry was answered Yes in the window and a rise is entered,
        ' set the pitch-control flag and the slope
        If ThisRoofPitchDim.CurrentAnswer Is ThisRoofPitchDim.Answers("Yes") Then
            If windowset.Dimensions(RoofPitchEntryString).Value > 0 Then

                ' The flag is set only for a Yes answer with a rise above zero. In every other
                ' case the cases below treat the unit as having no pitch.
                pitchControlFlag = True

                ' Get the ratio of rise to run from the pitch run and rise
                roofPitchSlope = windowset.Dimensions(RoofPitchEntryString).Value / windowset.Dimensions(RoofPitchRunString).Value
            End If
        End If

        ' Candidate value for the short side: height minus the drop across the width.
        Dim newVertLimit As Single

        ' Perform dimension logic for trapezoids 
        Select Case NewDimension.BackendName

            ' Cases here match BackendName, while the right-triangle routine matches DisplayName.
            Case "Overall Frame Width"
                Width = NewDimension
                ' With a pitch, the short side follows the width. For example, height 60, width 48
                ' and slope 0.5 give a short side of 36. If that would be zero or less, the height
                ' is raised to short side + width * slope instead.
                If pitchControlFlag Then

                    ' If the slope was determined earlier based on the pitch input,
                    ' apply the pitch to determine the height here
                    newVertLimit = Height.Value - Width.Value * roofPitchSlope

                    ' Check for the case where the new height will be less than zero.
                    If newVertLimit <= 0 Then
                        ' Set the value of the overall height to the new width,
                        Height.Value = TopSide.Value + Width.Value * roofPitchSlope
                    Else
                        ' Set the value of the overall height based on the lower bound set earlier.
                        TopSide.Value = newVertLimit
                    End If
                End If

            ' Height edit with a pitch: the short side moves to keep the slope. For example,
            ' height 30, width 48 and slope 0.5 give 6. A change that would leave no short side is
            ' refused.
            Case "Overall Frame Height"
                Height = NewDimension

                If pitchControlFlag Then

                    ' Apply the roof-pitch slope to get the new allowable overall height
                    newVertLimit = Height.Value - Width.Value * roofPitchSlope

                    If newVertLimit <= 0 Then
                        ' Cannot accept this change, reject and refire
                        Height.Value = OldDimension.Value
                    Else
                        ' Move the top side over to adjust for the new height
                        TopSide.Value = newVertLimit
                    End If

                ElseIf Height.Value <= TopSide.Value Then
                    ' With no pitch, only a height at or below the short side is acted on. The
                    ' slope comes from the old height: (60 - 36) / 48 = 0.5. The short side is
                    ' then moved down by that slope, or the edit is refused if nothing would be
                    ' left.
                    roofPitchSlope = (OldDimension.Value - TopSide.Value) / Width.Value
                    ' Apply the pitch slope to get the new allowable overall height
                    newVertLimit = Height.Value - Width.Value * roofPitchSlope

                    If newVertLimit <= 0 Then
                        Height.Value = OldDimension.Value
                    Else
                        TopSide.Value = newVertLimit
                    End If

                End If

            ' Short side edit with a pitch: the height follows. For example, 36 + 48 * 0.5 = 60.
            Case "Overall Frame Short Side"

                TopSide = NewDimension

                If pitchControlFlag Then
                    ' Set the overall height based on the width and the angle
                    Height.Value = TopSide.Value + Width.Value * roofPitchSlope

                ElseIf TopSide.Value >= Height.Value Then
                    ' With no pitch, a short side at or above the height raises the height by the
                    ' old height-to-short-side difference. If the old short side was zero, the
                    ' edit is refused.
                    If OldDimension.Value > 0 Then
                        ' Set the overall height based on the width and the old difference between
                        ' the height and the top side.
                        roofPitchSlope = (Height.Value - OldDimension.Value) / Width.Value
                        Height.Value = TopSide.Value + windowset.Width * roofPitchSlope
                    Else
                        TopSide.Value = OldDimension.Value
                    End If
                End If

            Case "Roof Pitch Entry"

                If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                    ' If Roof Pitch Entry was answered yes in the window,
                    ' unlock the roof-pitch entry controls,
                    ' and try to set the roof-pitch rise
                    windowset.Dimensions(RoofPitchEntryString).Visible = True
                    windowset.Dimensions(RoofPitchRunString).Visible = True

                    ' All three sizes must be above zero before the rise is worked back. For
                    ' example, 12 * (60 - 36) / 48 = 6.
                    If TopSide.Value > 0 And Height.Value > 0 And Width.Value > 0 Then
                        ' If the width and height are already set, set rake based on the two
                        ' Use pitch run and rise 

                        windowset.Dimensions(RoofPitchEntryString).Value = windowset.Dimensions(RoofPitchRunString).Value * (Height.Value - TopSide.Value) / Width.Value
                    End If
                Else
                    ' if Roof Pitch is not yes, re-lock the rake control
                    windowset.Dimensions(RoofPitchEntryString).Visible = False
                    windowset.Dimensions(RoofPitchRunString).Visible = False
                End If

            Case "Roof Pitch Rise"

                ' do not allow the value to be changed to non-numeric or undetermined states
                If NewDimension.Value <= 0 Then
                    NewDimension.Value = OldDimension.Value

                Else
                    ' Apply the new pitch slope to the overall frame dimensions.
                    ' Calculate the slope for the overall frame dimensions.
                    roofPitchSlope = NewDimension.Value / windowset.Dimensions(RoofPitchRunString).Value

                    ' The sizes are adjusted only once a width and at least one of the two sides
                    ' are set.
                    If Width.Value > 0 And (TopSide.Value > 0 Or Height.Value > 0) Then
                        ' Apply the slope to the current width to get a new height
                        newVertLimit = Height.Value - Width.Value * roofPitchSlope
                        If newVertLimit <= 0 Then
                            ' Move the top side up to match the new height
                            Height.Value = TopSide.Value + roofPitchSlope * windowset.Width
                        Else
                            ' otherwise, set the new height
                            TopSide.Value = newVertLimit
                        End If
                    End If
                End If

            Case "Roof Pitch Run"
                If NewDimension.Value <= 0 Then
                    NewDimension.Value = OldDimension.Value

                Else
                    ' Apply the new pitch slope to the overall frame dimensions.
                    ' calculate the slope for the overall frame dimensions.
                    If Width.Value > 0 And (TopSide.Value > 0 Or Height.Value > 0) Then
                        roofPitchSlope = windowset.Dimensions(RoofPitchEntryString).Value / NewDimension.Value
                        ' Apply the slope to the current width to get a new height
                        newVertLimit = Height.Value - Width.Value * roofPitchSlope

                        If newVertLimit <= 0 Then
                            ' Move the top side up to match the new height
                            Height.Value = TopSide.Value + roofPitchSlope * windowset.Width
                        Else
                            ' otherwise, set the new height
                            TopSide.Value = newVertLimit
                        End If
                    End If
                End If

        End Select

        ' Prevent someone from rejecting the dimension change.
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso _
           Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then

            ' Final guard after the cases. An edited height not above the short side, or an edited
            ' short side not below the height, is put back to its old value. Only the edited
            ' dimension is reverted; values written to other dimensions above stay as set.
            If NewDimension.BackendName = "Overall Frame Height" AndAlso _
                    windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then

                NewDimension.Value = OldDimension.Value
            End If

            If NewDimension.BackendName = "Overall Frame Short Side" AndAlso _
                    windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then

                NewDimension.Value = OldDimension.Value

            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles one edited dimension of a parallelogram. Overall Frame Pitch Offset is the vertical
    ''' drop across the width. While a pitch is in force, the offset is width * rise / run and is
    ''' locked against direct edits.
    ''' </summary>
    Public Sub DimensionChangeLogicParallelogram(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

        Dim pitchControlFlag As Boolean

        ' Set pitch-control flag based on pitch-entry answer.
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then

                If windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes" Then

                    ' Unlock the pitch-control values
                    windowset.Dimensions("Roof Pitch Rise").Visible = True
                    windowset.Dimensions("Roof Pitch Run").Visible = True
                    ' Locked while the pitch controls the offset, and unlocked again on any other
                    ' answer.
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = True
                    pitchControlFlag = True

                    ' Set the run such that the ratio will match the present offset ratio
                    windowset.Dimensions("Roof Pitch Run").Value = 12
                    ' The rise is worked back from the current offset with run 12. For example,
                    ' offset 12 and width 48 give 12 * 12 / 48 = 3.
                    If windowset.Width > 0 Then
                        windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value * windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width
                    End If

                Else
                    windowset.Dimensions("Roof Pitch Rise").Visible = False
                    windowset.Dimensions("Roof Pitch Run").Visible = False
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = False
                    pitchControlFlag = False
                End If
            End If
        Else
            ' For other edits the flag comes only from the stored answer. An answer of Nothing
            ' leaves the flag False.
            If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then
                If windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes" Then
                    pitchControlFlag = True
                    windowset.Dimensions("Roof Pitch Rise").Visible = True
                    windowset.Dimensions("Roof Pitch Run").Visible = True
                Else
                    pitchControlFlag = False
                    windowset.Dimensions("Roof Pitch Rise").Visible = False
                    windowset.Dimensions("Roof Pitch Run").Visible = False
                End If
            End If
        End If

        ' Establish the overall Dimension control
        If pitchControlFlag Then

            Dim roofHeight As Single

            ' if the first affected dimension has been determined to be the base,
            ' calculate the of the roof-pitch angle only when the slope is entered.  
            Select Case NewDimension.BackendName
                ' Width edit: the offset follows the new width. For example, 48 * 3 / 12 = 12. An
                ' offset that would reach the frame height is refused, and the width is set back
                ' to windowset.Width.
                Case "Overall Frame Width"
                    ' We must unlock the overall pitch offset when the slope or base entry is made
                    roofHeight = NewDimension.Value * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value

                    If roofHeight >= windowset.Height Then
                        ' Reject the attempted change if the resulting slope is too great.
                        NewDimension.Value = windowset.Width
                    Else
                        windowset.Dimensions("Overall Frame Pitch Offset").Value = roofHeight
                    End If

                ' Here a height equal to the offset is accepted. With no pitch, below, an equal
                ' height is refused.
                Case "Overall Frame Height"
                    ' Try to modify the slope if the new height is too short or long.

                    If NewDimension.Value < windowset.Dimensions("Overall Frame Pitch Offset").Value Then
                        ' Reject the attempted change if the resulting slope is too great.
                        NewDimension.Value = windowset.Height
                    End If

                ' Offset edits are ignored while a pitch is in force, since the offset is derived
                ' from width and pitch.
                Case "Frame Pitch Offset"
                    ' DO NOT fire this logic if the slope is not specified.
                    ' We should not have two dimensions change at once,
                    ' to prevent an overly-complex solution.

                    Exit Sub

                Case "Roof Pitch Entry"
                    ' If the user locks on a slope, ignore the request, since we need
                    ' to maintain the lock on the controlling dimension.
                    Exit Sub

                ' If the new offset reaches the frame height, the height grows so that the side
                ' (height - offset) keeps its length. For example, height 60, old offset 12 and
                ' new offset 66 give 114. The height is set before the offset because the formula
                ' reads the old offset.
                Case "Roof Pitch Rise"

                    ' Calculate the roof-pitch angle based on slope and base.
                    ' Try to modify the width if the new slope is too great.
                    roofHeight = windowset.Width * NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value

                    If roofHeight >= windowset.Height Then
                        windowset.Height = roofHeight + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value

                    End If

                    windowset.Dimensions("Overall Frame Pitch Offset").Value = roofHeight

                ' Same as the rise case, with the new run as divisor.
                Case "Roof Pitch Run"

                    ' Calculate the roof-pitch angle based on slope and base.
                    ' Try to modify the width if the new slope is too great.
                    roofHeight = windowset.Width * windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value

                    If roofHeight >= windowset.Height Then
                        windowset.Height = roofHeight + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value

                    End If

                    windowset.Dimensions("Overall Frame Pitch Offset").Value = roofHeight

            End Select

        Else

            Select Case NewDimension.BackendName
                ' With no pitch, a width edit recalculates nothing else.
                Case "Overall Frame Width"


                    ' In this case, do not allow modifications to the base.
                    Exit Sub

                Case "Overall Frame Height"

                    ' In this case, adjust the offset if the frame height becomes too short.
                    If NewDimension.Value <= windowset.Dimensions("Overall Frame Pitch Offset").Value Then
                        NewDimension.Value = windowset.Height

                    End If

                ' The offset must stay below the frame height. Otherwise it is set back to the
                ' stored Overall Frame Pitch Offset.
                Case "Overall Frame Pitch Offset"
                    ' In this case, adjust the pitch offset if the it becomes too large.
                    If NewDimension.Value >= windowset.Height Then
                        NewDimension.Value = windowset.Dimensions("Overall Frame Pitch Offset").Value

                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Applies the same rules as DimensionChangeLogicParallelogram, line for line.
    ''' </summary>
    Public Sub DimensionChangeLogicPitchedParallelogram(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

        Dim pitchControlFlag As Boolean

        ' Set pitch-control flag based on pitch-entry answer.
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then

                If windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes" Then

                    ' Unlock the pitch-control values
                    windowset.Dimensions("Roof Pitch Rise").Visible = True
                    windowset.Dimensions("Roof Pitch Run").Visible = True
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = True
                    pitchControlFlag = True

                    ' Set the run such that the ratio will match the present offset ratio
                    windowset.Dimensions("Roof Pitch Run").Value = 12
                    If windowset.Width > 0 Then
                        windowset.Dimensions("Roof Pitch Rise").Value = windowset.Dimensions("Roof Pitch Run").Value * windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width
                    End If

                Else
                    windowset.Dimensions("Roof Pitch Rise").Visible = False
                    windowset.Dimensions("Roof Pitch Run").Visible = False
                    windowset.Dimensions("Overall Frame Pitch Offset").Locked = False
                    pitchControlFlag = False

                End If
            End If
        Else
            If Not IsNothing(windowset.Dimensions("Roof Pitch Entry").CurrentAnswer) Then
                If windowset.Dimensions("Roof Pitch Entry").CurrentAnswer.BackendName = "Yes" Then
                    pitchControlFlag = True
                    windowset.Dimensions("Roof Pitch Rise").Visible = True
                    windowset.Dimensions("Roof Pitch Run").Visible = True
                Else
                    pitchControlFlag = False
                    windowset.Dimensions("Roof Pitch Rise").Visible = False
                    windowset.Dimensions("Roof Pitch Run").Visible = False
                End If
            End If
        End If

        ' Establish the overall Dimension control
        If pitchControlFlag Then

            Dim roofHeight As Single

            ' if the first affected dimension has been determined to be the base,
            ' calculate the of the roof-pitch angle only when the slope is entered.  
            Select Case NewDimension.BackendName
                Case "Overall Frame Width"
                    ' We must unlock the overall pitch offset when the slope or base entry is made
                    roofHeight = NewDimension.Value * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value

                    If roofHeight >= windowset.Height Then
                        ' Reject the attempted change if the resulting slope is too great.
                        NewDimension.Value = windowset.Width
                    Else
                        windowset.Dimensions("Overall Frame Pitch Offset").Value = roofHeight
                    End If

                Case "Overall Frame Height"
                    ' Try to modify the slope if the new height is too short or long.

                    If NewDimension.Value < windowset.Dimensions("Overall Frame Pitch Offset").Value Then
                        ' Reject the attempted change if the resulting slope is too great.
                        NewDimension.Value = windowset.Height
                    End If

                Case "Frame Pitch Offset"
                    ' DO NOT fire this logic if the slope is not specified.
                    ' We should not have two dimensions change at once,
                    ' to prevent an overly-complex solution.

                    Exit Sub

                Case "Roof Pitch Entry"
                    ' If the user locks on a slope, ignore the request, since we need
                    ' to maintain the lock on the controlling dimension.
                    Exit Sub

                Case "Roof Pitch Rise"

                    ' Calculate the roof-pitch angle based on slope and base.
                    ' Try to modify the width if the new slope is too great.
                    roofHeight = windowset.Width * NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value

                    If roofHeight >= windowset.Height Then
                        ' Height is set before the offset because this formula reads the old
                        ' offset. The side length is kept, for example 60 - 12 = 48 before and
                        ' after.
                        windowset.Height = roofHeight + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                        ' Attempt was made to make the pitch offset reach the frame height,
                        ' so we are adjusting the height out to keep the side above the pitch.
                    End If

                    windowset.Dimensions("Overall Frame Pitch Offset").Value = roofHeight

                Case "Roof Pitch Run"

                    ' Calculate the roof-pitch angle based on slope and base.
                    ' Try to modify the width if the new slope is too great.
                    roofHeight = windowset.Width * windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value

                    If roofHeight >= windowset.Height Then
                        windowset.Height = roofHeight + windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value

                    End If

                    windowset.Dimensions("Overall Frame Pitch Offset").Value = roofHeight

            End Select

        Else

            Select Case NewDimension.BackendName
                Case "Overall Frame Width"


                    ' In this case, do not allow modifications to the base.
                    Exit Sub

                Case "Overall Frame Height"

                    ' In this case, adjust the offset if the frame height becomes too short.
                    If NewDimension.Value <= windowset.Dimensions("Overall Frame Pitch Offset").Value Then
                        NewDimension.Value = windowset.Height

                    End If

                Case "Overall Frame Pitch Offset"
                    ' In this case, adjust the pitch offset if the it becomes too large.
                    If NewDimension.Value >= windowset.Height Then
                        NewDimension.Value = windowset.Dimensions("Overall Frame Pitch Offset").Value

                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Copies the overall sizes to every window. If width, height or offset is zero or less, no
    ''' window is changed.
    ''' </summary>
    Public Sub FillPitchedParallelogram(ByVal windowset As AWindowset)

        ' This routine sets generic window fill logic for a pitched parallelogram
        ' ( trapezoid, parallelogram, and right triangle ) These values may be
        ' overriden by vendor specific logic if necessary.

        Dim window As Window

        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Pitch Offset").Value > 0 Then

            For Each window In windowset.Windows
                window.Dimensions("Frame Width").Value = windowset.Width
                window.Dimensions("Frame Height").Value = windowset.Height
                window.Dimensions("Frame Pitch Offset").Value = windowset.Dimensions("Overall Frame Pitch Offset").Value

                ' Head length is the sloped top edge. For example, width 48 and offset 14 give
                ' Sqrt(48^2 + 14^2) = 50.
                window.Dimensions("Frame Head Length").Value _
                   = Sqrt((windowset.Width ^ 2 + windowset.Dimensions("Overall Frame Pitch Offset").Value ^ 2))
                window.Dimensions("Frame Side Length").Value _
                   = windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                ' Atan returns radians. The width check above keeps the divisor above zero.
                window.Dimensions("Frame Pitch Angle").Value _
                   = Atan(windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same fill as FillPitchedParallelogram.
    ''' </summary>
    Public Sub FillParallelogram(ByVal windowset As AWindowset)

        ' This routine sets generic window fill logic for any parallelogram-like sub-unit.
        ' Incudes Trapezoids, parallelograms, and right & 1/2-isosceles triangles.

        Dim window As Window

        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Pitch Offset").Value > 0 Then

            For Each window In windowset.Windows
                window.Dimensions("Frame Width").Value = windowset.Width
                window.Dimensions("Frame Height").Value = windowset.Height
                window.Dimensions("Frame Pitch Offset").Value = windowset.Dimensions("Overall Frame Pitch Offset").Value

                window.Dimensions("Frame Head Length").Value _
                    = Sqrt((windowset.Width ^ 2 + windowset.Dimensions("Overall Frame Pitch Offset").Value ^ 2))
                window.Dimensions("Frame Side Length").Value _
                    = windowset.Height - windowset.Dimensions("Overall Frame Pitch Offset").Value
                window.Dimensions("Frame Pitch Angle").Value _
                    = Atan(windowset.Dimensions("Overall Frame Pitch Offset").Value / windowset.Width)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets window types, window sizes and mull shapes for a unit with one clipped corner. The
    ''' slope is the drop over the clipped run, (Height - Short Side) / (Width - Head Length). For
    ''' example, (60 - 36) / (48 - 24) = 1.
    ''' </summary>
    Public Sub FillClipCorner(ByVal windowset As AWindowset)

        ' Worked out before the size check. Single division by zero gives Infinity or NaN rather
        ' than an exception.
        Dim slope As Single = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / _
            (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value)

        Dim offset As Single
        Dim mull As Mull
        Dim window As Window

        ' Set the Mull and window slopes for the offset proportional to the overall mull slope.
        Dim mullOffset As Single
        Dim windowOffset As Single

        ' Set the new sash and perimeter frame heights and pitch angles proportional to The new offset
        Dim newSlope As Mull.Slope

        If windowset.Dimensions("Overall Frame Width").Value > 0 And _
            windowset.Dimensions("Overall Frame Height").Value > 0 And _
            windowset.Dimensions("Overall Frame Short Side").Value > 0 And _
            windowset.Dimensions("Overall Frame Head Length").Value > 0 Then

            ' Windows are sorted by where they sit against the clip line, at StartX + Width - Head
            ' Length when facing left and at StartX + Head Length when facing right. A window
            ' crossing the line is SlopeLtToLt, one wholly in the clipped run is SlopeRtToLt, and
            ' the rest are Rectangular.
            For Each window In windowset.Windows

                ' Set all window types to sloped windows so they do not intersect the overall slope
                If windowset.Facing = FacingTypes.Left Then

                    If window.StartX < _
                        windowset.StartX + windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value Then

                        If window.StartX + window.Width > _
                            windowset.StartX + windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value Then
                            window.WindowType = WindowTypes.SlopeLtToLt

                        Else
                            window.WindowType = WindowTypes.SlopeRtToLt

                        End If

                    Else
                        window.WindowType = WindowTypes.Rectangle

                    End If

                Else    ' facing = right

                    If window.StartX + window.Width > _
                        windowset.StartX + windowset.Dimensions("Overall Frame Head Length").Value Then

                        If window.StartX < _
                            windowset.StartX + windowset.Dimensions("Overall Frame Head Length").Value Then

                            window.WindowType = WindowTypes.SlopeLtToLt

                        Else
                            window.WindowType = WindowTypes.SlopeRtToLt

                        End If

                    Else

                        window.WindowType = WindowTypes.Rectangle

                    End If

                End If

                ' Set the window slope and height parameters by the new frame slope.
                windowOffset = slope * (windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value)

                ' windowOffset equals Height - Short Side, the same for every window. For example,
                ' 1 * 24 = 24.
                Select Case window.WindowType
                    Case WindowTypes.SlopeLtToLt

                        window.Dimensions("Frame Height").Value = windowset.Dimensions("Overall Frame Height").Value

                        If windowset.Facing = FacingTypes.Left Then

                            ' The short side grows with the distance from the unit's left edge at
                            ' the frame slope.
                            window.Dimensions("Frame Short Side").Value = _
                                windowset.Dimensions("Overall Frame Short Side").Value _
                                   + (window.StartX - windowset.StartX) * slope

                            ' The window's own rules run after its short side is set and before
                            ' its head length is set. The same dimension is passed as both new and
                            ' old.
                            window.DimensionChangeLogic(window.Dimensions("Frame Short Side"), _
                            window.Dimensions("Frame Short Side"))

                            window.Dimensions("Frame Head Length").Value = _
                                windowset.Dimensions("Overall Frame Head Length").Value _
                                   - ((windowset.StartX + windowset.Width) - (window.StartX + window.Width))

                        Else

                            ' Facing right, the distance is measured in from the unit's right
                            ' edge.
                            window.Dimensions("Frame Short Side").Value = _
                                windowset.Dimensions("Overall Frame Short Side").Value _
                                   + ((windowset.StartX + windowset.Width) - (window.StartX + window.Width)) * slope

                            window.DimensionChangeLogic(window.Dimensions("Frame Short Side"), _
                            window.Dimensions("Frame Short Side"))

                            window.Dimensions("Frame Head Length").Value = _
                                windowset.Dimensions("Overall Frame Head Length").Value _
                                   - ((window.StartX - windowset.StartX))

                        End If

                        ' For example, offset 24 and a sloped run of 24 give about 33.94.
                        window.Dimensions("Frame Pitched Head Length").Value _
                           = Sqrt((slope * (window.Width - window.Dimensions("Frame Head Length").Value)) ^ 2 + (window.Width - window.Dimensions("Frame Head Length").Value) ^ 2)

                        window.Dimensions("Frame Pitch Angle").Value _
                           = Atan(windowOffset / (windowset.Dimensions("Overall Frame Width").Value - _
                                                  windowset.Dimensions("Overall Frame Head Length").Value))

                    Case WindowTypes.Rectangle

                        window.Height = windowset.Height

                    Case WindowTypes.SlopeRtToLt
                        offset = windowset.Dimensions("Overall Frame Short Side").Value

                        If windowset.Facing = FacingTypes.Left Then
                            window.Dimensions("Frame Short Side").Value = offset + (window.StartX - windowset.StartX) * slope

                        Else
                            window.Dimensions("Frame Short Side").Value = offset + ((windowset.StartX + windowset.Width) - (window.StartX + window.Width)) * slope

                        End If

                        ' For example, short side 36, width 12 and slope 1 give 48.
                        window.Dimensions("Frame Height").Value = window.Dimensions("Frame Short Side").Value + window.Width * slope

                        window.Dimensions("Frame Head Length").Value _
                            = Sqrt((window.Height - window.Dimensions("Frame Short Side").Value) ^ 2 + window.Width ^ 2)

                        ' Atan(slope) in radians. This is the same angle for every sloped window.
                        window.Dimensions("Frame Pitch Angle").Value _
                            = Atan(slope)

                End Select

            Next

            ' Set the mull slope parameters by the mull dimensions and frame slope.
            mullOffset = windowset.Dimensions("Overall Frame Short Side").Value
            For Each mull In windowset.mulls

                newSlope = New Mull.Slope
                newSlope.Facing = windowset.Facing
                If windowset.Facing = FacingTypes.Left Then
                    newSlope.ShortSide = mullOffset + (mull.StartX - windowset.StartX) * slope
                    newSlope.TallSide = newSlope.ShortSide + mull.Width * slope
                Else
                    newSlope.TallSide = mullOffset + ((windowset.StartX + windowset.Width) - mull.StartX) * slope
                    newSlope.ShortSide = newSlope.TallSide - mull.Width * slope
                End If

                mull.Height = newSlope.TallSide
                ' A mull whose tall side would pass the frame height is cut to the frame height
                ' with no slope shape. Otherwise it is as tall as its tall side and carries the
                ' slope.
                If newSlope.TallSide > windowset.Height Then
                    ' Change this mull to a slope type to prevent intersection
                    mull.SetShape(Nothing)
                    mull.Height = windowset.Height
                Else
                    mull.SetShape(newSlope)
                End If

            Next
        Else    ' necessary widths are 0, hide all the parts.
            ' When a size is missing, the mulls get zero height and the windows are left as they
            ' were.
            For Each mull In windowset.mulls

                mull.Height = 0

            Next
        End If

    End Sub

    ''' <summary>
    ''' Only windows of type SlopeSTDRight are filled; other types keep their sizes. The clipped run
    ''' (Width - Head Length) is split evenly over the two corners.
    ''' </summary>
    Public Sub FillDoubleClipCorner(ByVal windowset As AWindowset)

        ' This routine sets generic logic for a pitched parallelogram
        ' ( trapezoid, parallelogram, and right triangle ) with clipped corners.
        ' This code assumes that all clipping offsets are equal.
        ' These values may be
        ' overriden by vendor specific logic if necessary.

        Dim window As Window
        Dim offset As Single


        If windowset.Dimensions("Overall Frame Width").Value > 0 And _
            windowset.Dimensions("Overall Frame Height").Value > 0 And _
            windowset.Dimensions("Overall Frame Short Side").Value > 0 And _
            windowset.Dimensions("Overall Frame Head Length").Value > 0 Then


            ' Calculate the pitch angle
            Dim pitchAngle As Single = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) _
                                       / _
                                       (windowset.Dimensions("Overall Frame Width").Value - _
                                        windowset.Dimensions("Overall Frame Head Length").Value)


            For Each window In windowset.Windows

                ' The same value for every window: the drop at each clipped corner.
                offset = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value

                Select Case window.WindowType

                    Case WindowTypes.SlopeSTDRight

                        window.Dimensions("Frame Height").Value = windowset.Dimensions("Overall Frame Height").Value
                        window.Dimensions("Frame Short Side").Value = windowset.Dimensions("Overall Frame Short Side").Value

                        window.DimensionChangeLogic(window.Dimensions("Frame Short Side"), _
                            window.Dimensions("Frame Short Side"))

                        window.Dimensions("Frame Head Length").Value = windowset.Dimensions("Overall Frame Head Length").Value
                        ' The horizontal part is half the clipped run. For example, (48 - 24) / 2
                        ' = 12.
                        window.Dimensions("Frame Pitched Head Length").Value _
                           = Sqrt(((window.Height - window.Dimensions("Frame Short Side").Value) ^ 2) + ((window.Width - window.Dimensions("Frame Head Length").Value) / 2) ^ 2)
                        ' For example, offset 12 over a half run of 12 gives Atan(1), about 0.785
                        ' radians.
                        window.Dimensions("Frame Pitch Angle").Value = Atan(offset / ((windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value) / 2))

                End Select
            Next
        End If

    End Sub

#End Region

End Class
