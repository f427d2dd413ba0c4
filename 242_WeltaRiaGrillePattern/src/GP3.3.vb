#Region " Imports "

Imports System
Imports System.Math
Imports ZALDETIA.Utilities
Imports WeltaRia.WindowClassLibrary

#End Region

Partial Public Class GP3
    Inherits clsGrillePattern

#Region " Private Subs and Functions "

    ''' <summary>
    ''' Get the DOx Height and y pos of this DO
    ''' </summary>
    ''' <remarks>This function will work for windows on multiple cannonical sides</remarks>
    Private Function GetDOHeight(ByVal oGlass As Glass, ByRef DOStartY As Single, ByRef DOHeight As Single) As Single
        '   We are going to need the pitch and the radius offset from each side no matter what shape we are
        '   Setup some global variables that we use a lot and will not need to look up again.
        Dim JHeight As Single, JWidth As Single
        ' The results come back only through the ByRef DOStartY and DOHeight. Callers such as
        ' ValidatePreviousGrilleBars read those two arguments.
        Dim RightHeight As Single, JoineryOverlap As Single
        Dim GPLengthFactor As Single
        Dim LeftJoineryWidth As Single
        Dim RadOff As Single
        Dim XA As Single, YA As Single, Pitch As Single

        ' RadOff comes from "Frame Radius Point Offset" first and falls back to "Frame Short
        ' Side". If neither dimension exists it stays 0.
        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            RadOff = window.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not window.Dimensions("Frame Short Side") Is Nothing And _
            (window.WindowType <> WindowTypes.TypeO And window.WindowType <> WindowTypes.TypeM) Then
            RadOff = window.Dimensions("Frame Short Side").Value
        End If

        ' YA is read whenever XA exists, so the two dimensions must be present together. Without
        ' them both stay 0, and the circle-cut cases measure from the window corner.
        If Not window.Dimensions("Frame XA") Is Nothing Then
            XA = window.Dimensions("Frame XA").Value
            YA = window.Dimensions("Frame YA").Value
        End If
        ' Pitch is passed straight to Math.Cos and Math.Tan, so it must be in radians. When the
        ' dimension is absent it stays 0. Then Cos = 1 and Tan = 0, and the pitched formulas
        ' reduce to plain offsets.
        If Not window.Dimensions("Frame Pitch Angle") Is Nothing Then
            Pitch = window.Dimensions("Frame Pitch Angle").Value
        End If

        'We need to know where we are within the window to know what to subtract for DO size
        JHeight = oGlass.DOStartX - window.StartX
        ' JHeight holds the glass's X offset from window.StartX and JWidth its Y offset from
        ' window.StartY. Every formula below uses them in that sense, whatever the names suggest.
        JWidth = oGlass.DOStartY - window.StartY
        ' The two LightSpeed offsets are the clearances used below. JoineryOverlap is the
        ' horizontal allowance and GPLengthFactor is the clearance from each edge.
        JoineryOverlap = JoineryI.LightSpeedWidthOffset
        GPLengthFactor = JoineryI.LightSpeedHeightOffset


        'Find the new DOstart Y Based upon the window shape and the position in the window
        Select Case window.WindowType
            Case WindowTypes.TypeI
                ' On a pitched edge the clearance is measured square to the slope. Vertically it
                ' grows to GPLengthFactor / Cos(Pitch), and the JoineryOverlap adds Tan(Pitch) of
                ' rise. Example: Pitch 0.785 rad, GPLengthFactor 1 and JoineryOverlap 0.5 give
                ' 1.414 + 0.5, so DOStartY = JWidth + 1.914.
                DOStartY = JWidth + GPLengthFactor / Cos(Pitch) + JoineryOverlap * Tan(Pitch)

            Case Else
                DOStartY = JWidth + GPLengthFactor
        End Select

        Select Case window.WindowType
            Case WindowTypes.TypeC
                'Top & Bottom only - DOx Height No Change
                DOHeight = oGlass.DOHeight - GPLengthFactor - GPLengthFactor / Cos(Pitch) - JoineryOverlap * Tan(Pitch)
            Case WindowTypes.TypeD
                'Top Only - No Change
                DOHeight = oGlass.DOHeight - GPLengthFactor - GPLengthFactor / Cos(Pitch)
            Case WindowTypes.TypeE
                'Bottom Only - DOy No Change in Size - y pos change
                DOHeight = oGlass.DOHeight - GPLengthFactor - GPLengthFactor / Cos(Pitch) - JoineryOverlap * Tan(Pitch)
            Case WindowTypes.TypeI
                'None - change Both DOx & y pos
                DOHeight = oGlass.DOHeight - 2 * GPLengthFactor / Cos(Pitch) - 2 * JoineryOverlap * Tan(Pitch)
            Case WindowTypes.TypeK
                'Top Only With Circle - No Change to Anything
                DOHeight = oGlass.DOHeight - GPLengthFactor - GPLengthFactor / Cos(Pitch)
            Case WindowTypes.TypeM
                'Bottom with Circle or Polygon - DOy change in Size - y pos no change
                'Grid Pattern Tangent to Bottom Right Corner
                '   Grid Pattern Tangent to Top Left Corner
                If window.Facing = FacingTypes.Right Then
                    ' RightHeight is the distance from the radius point (inset by RadOff) to the
                    ' glass corner, shortened by the clearance. DOHeight is then the rise of that
                    ' circle at the glass's horizontal distance, found by Pythagoras. If the
                    ' horizontal term exceeds RightHeight, the square root gets a negative
                    ' argument, Math.Sqrt returns NaN, and DOHeight becomes NaN.
                    RightHeight = Sqrt(((Window.Width - JHeight - RadOff) ^ 2) + _
                        ((JWidth - RadOff) ^ 2)) - GPLengthFactor
                    DOHeight = Sqrt(RightHeight ^ 2 - (window.Width - (JHeight + _
                        oGlass.DOWidth) - RadOff + JoineryOverlap) ^ 2) - (JWidth - _
                        RadOff + GPLengthFactor)
                Else
                    ' Left-facing mirror of the branch above. Distances are measured from the
                    ' window's left edge instead of its right.
                    RightHeight = Sqrt(((JHeight + oGlass.DOWidth - RadOff) ^ 2) + _
                        ((JWidth - RadOff) ^ 2)) - GPLengthFactor
                    DOHeight = Sqrt(RightHeight ^ 2 - (JHeight - RadOff + JoineryOverlap) ^ 2) - _
                        (JWidth - RadOff + GPLengthFactor)
                End If
            Case WindowTypes.TypeO
                'Top Only with Circle or Polygon - No Change to Anything
                ' Not yet touched - don't count on it working

                'Grid Pattern Tangent to Bottom Left Corner
                '   Grid Pattern Tangent to Top Right Corner
                If window.Facing = FacingTypes.Right Then
                    LeftJoineryWidth = window.Width - JHeight - JoineryOverlap - RadOff

                    DOHeight = window.Height - window.Width + RadOff - DOStartY + _
                        Sqrt(LeftJoineryWidth ^ 2 - (window.Width - (JHeight + _
                        oGlass.DOWidth) - RadOff + JoineryOverlap) ^ 2)

                Else
                    LeftJoineryWidth = JHeight + oGlass.DOWidth - RadOff - JoineryOverlap

                    DOHeight = window.Height - window.Width + RadOff - DOStartY + _
                        Sqrt(LeftJoineryWidth ^ 2 - (JHeight - RadOff + JoineryOverlap) ^ 2)

                End If
            Case WindowTypes.TypeQ
                'Bottom Only with Circle or Polygon - DOy change in Size - y pos no change
                'Grid Pattern Tangent to Bottom Right Corner
                '   Grid Pattern Tangent to Top Left Corner
                If window.Facing = FacingTypes.Right Then
                    ' XA and YA shift the distances so they are taken from the arc centre.
                    ' RightHeight is the radius that reaches the far lower corner of the glass,
                    ' less GPLengthFactor.
                    RightHeight = Sqrt((((XA + Window.Width - JHeight - _
                        oGlass.DOWidth) ^ 2) + ((YA + JWidth + oGlass.DOHeight) ^ 2))) - _
                         GPLengthFactor
                    DOHeight = Sqrt(RightHeight ^ 2 - ((XA + Window.Width - (JHeight + oGlass.DOWidth) + _
                        JoineryOverlap) ^ 2)) - (YA + DOStartY)
                Else
                    RightHeight = Sqrt((((XA + JHeight) ^ 2) + ((YA + JWidth + oGlass.DOHeight) ^ 2))) - _
                         GPLengthFactor
                    DOHeight = Sqrt(RightHeight ^ 2 - (XA + JHeight + JoineryOverlap) ^ 2) - (YA + DOStartY)
                End If
            Case WindowTypes.TypeS
                'Bottom with Circle or Polygon - DOy change in Size - y pos no change
                'Grid Pattern Tangent to Bottom Right Corner
                '   Grid Pattern Tangent to Top Left Corner
                If window.Facing = FacingTypes.Right Then
                    RightHeight = Sqrt((((XA + Window.Width - JHeight) ^ 2) + _
                        ((YA + JWidth) ^ 2))) - GPLengthFactor
                    DOHeight = Sqrt(RightHeight ^ 2 - (XA + Window.Width - (JHeight + _
                        oGlass.DOWidth) + JoineryOverlap) ^ 2) - (YA + DOStartY)
                Else
                    RightHeight = Sqrt((((XA + JHeight + oGlass.DOWidth) ^ 2) + _
                        ((YA + JWidth) ^ 2))) - GPLengthFactor
                    DOHeight = Sqrt(RightHeight ^ 2 - (XA + JHeight + JoineryOverlap) ^ 2) - (YA + DOStartY)
                End If
            Case WindowTypes.TypeU
                'Bottom Single Curve
                'Grid Pattern Tangent to Middle of Radius or Green Line
                '   Left or Right Tangent
                If window.Facing = FacingTypes.Right Then
                    ' "Frame Major Radius" is read here without a Nothing check, so a TypeU window
                    ' must carry that dimension.
                    RightHeight = Sqrt((((window.StartX + Window.Width - JHeight - oGlass.DOWidth) ^ 2) + _
                         ((Window.Dimensions("Frame Major Radius").Value - Window.Height + JWidth + _
                         oGlass.DOHeight) ^ 2)))
                    DOHeight = Sqrt((RightHeight - GPLengthFactor) ^ 2 - (window.StartX + Window.Width - _
                         JHeight - oGlass.DOWidth + JoineryOverlap) ^ 2) - (Window.Dimensions("Frame Major Radius").Value - _
                          Window.Height) - (JWidth - window.StartY) - GPLengthFactor
                Else
                    RightHeight = Sqrt((((JHeight - window.StartX) ^ 2) + _
                        ((Window.Dimensions("Frame Major Radius").Value - Window.Height + JWidth + oGlass.DOHeight) ^ 2)))
                    DOHeight = Sqrt((RightHeight - GPLengthFactor) ^ 2 - (JHeight - window.StartX + JoineryOverlap) ^ 2) - _
                        (Window.Dimensions("Frame Major Radius").Value - Window.Height) - (JWidth - window.StartY) - GPLengthFactor
                End If
            Case WindowTypes.TypeZ
                'Bottom Circle Cut - Points are Center at XA,YA
                'Grid Pattern Tangent to XA,YA
                RightHeight = Sqrt(XA ^ 2 + (YA + (JWidth + oGlass.DOHeight)) ^ 2) - GPLengthFactor
                ' Example with XA 3, YA 1, JWidth + oGlass.DOHeight = 3 and GPLengthFactor 0:
                ' RightHeight = Sqrt(9 + 16) = 5, and DOHeight = Sqrt(25 - 9) - 1 - DOStartY = 3 -
                ' DOStartY.
                DOHeight = Sqrt(RightHeight ^ 2 - XA ^ 2) - YA - DOStartY
            ' The key-hole types share the TypeZ circle formula, centred at XA, YA.
            Case WindowTypes.TypeAA, WindowTypes.TypeAB
                'Bottom Key hole Singe Curve - Bottom Key Hole - Points are Center at XA,YA
                RightHeight = Sqrt(XA ^ 2 + (YA + (JWidth + oGlass.DOHeight)) ^ 2) - GPLengthFactor
                DOHeight = Sqrt(RightHeight ^ 2 - XA ^ 2) - YA - DOStartY
            ' No shaped edge applies, so the same flat clearance is taken off both the top and the
            ' bottom.
            Case Else
                'Do Not change DOX or Y - just subtract the base material on the 
                'Leading side of the window.
                DOHeight = oGlass.DOHeight - 2 * GPLengthFactor
        End Select

        ' Until this line DOStartY is relative to window.StartY, and the TypeO, TypeQ, TypeS,
        ' TypeZ and TypeAA/AB formulas subtract it in that relative form. It becomes absolute only
        ' here, so this step must stay after the Select.
        DOStartY = DOStartY + window.StartY

    End Function

    ''' <summary>
    ''' Collects the horizontal bars from earlier steps that should carry into oGlass. It walks
    ''' grilleEngine.Steps in order and returns an empty list when grilleEngine is Nothing.
    ''' </summary>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim GBs As New GrilleBarList, GB As GrilleBar
        Dim BarFound As Boolean
        ' Throughout, two positions within BarThickness * 3 / 4 of each other count as the same
        ' bar. Example: a thickness of 0.625 gives a 0.46875 tolerance each way.
        Dim BarThickness As Single, N As Integer, M As Integer, F As Integer
        Dim AG As Glass, NG As Glass, NS As [Step]
        Dim NextWindow As AWindow, NextGB As GrilleBar
        Dim NextValue As Single

        If Not grilleEngine Is Nothing Then

            BarThickness = Grilleapp.BarThickness

            For Each NS In grilleEngine.Steps
                NextWindow = NS.window

                'Make sure the Previous window has a grille pattern
                If Not NextWindow.Grillepattern Is Nothing Then

                    'Loop through all of the previous glass and get
                    For Each AG In NextWindow.glass
                        'If the glass is the target glass then exit this function
                        If AG Is oGlass Then Exit For
                        'Only if the Bar is with in the glass limits
                        For Each NextGB In NextWindow.Grillepattern.GrilleBars
                            ' Custom bars are never carried over. The test below also drops curved
                            ' bars (Radius > 0), and keeps only bars whose start and end Y lie
                            ' within the tolerance, meaning horizontal ones.
                            If NextGB.GrilleBarType <> GrilleBarTypes.Custom Then
                                'Make sure this bar is in the offset of the object in question
                                If (NextGB.DrawStartY + ((BarThickness * 3) / 4)) > NextGB.DrawEndY And _
                                (NextGB.DrawStartY - ((BarThickness * 3) / 4)) < NextGB.DrawEndY And _
                                Not NextGB.Radius > 0 Then
                                    'To be a possible previous bar it needs to be with the glass limits
                                    NextValue = NextGB.DrawStartX + ((NextGB.DrawEndX - NextGB.DrawStartX) / 2)
                                    ' The bar's X midpoint and its start Y must both fall strictly
                                    ' inside the neighbouring light. A bar lying exactly on a
                                    ' daylight-opening edge is not taken.
                                    If NextValue > AG.DOStartX And NextValue < AG.DOStartX + AG.DOWidth And _
                                    NextGB.DrawStartY > AG.DOStartY And NextGB.DrawStartY < AG.DOStartY + AG.DOHeight Then
                                        'Make sure that it is also within the confines of the window
                                        If NextGB.DrawStartY > oGlass.DOStartY And NextGB.DrawStartY < oGlass.DOStartY + oGlass.DOHeight Then
                                            'We have made it this far the variable NextGB has a potential previous
                                            'bar variable now we need to make sure it does not already exist in the 
                                            'GBs list

                                            BarFound = False
                                            ' When two bars are close, the first one found is
                                            ' kept. The order of the steps therefore decides which
                                            ' bar object ends up in the list.
                                            For Each GB In GBs
                                                If GB.DrawStartY + ((BarThickness * 3) / 4) > NextGB.DrawStartY And _
                                                GB.DrawStartY - ((BarThickness * 3) / 4) < NextGB.DrawStartY Then
                                                    'This bar is similar to something already added to the list
                                                    'we will not add it.
                                                    BarFound = True
                                                    Exit For
                                                End If
                                            Next

                                            'If this bar was never found add it to the list
                                            If Not BarFound Then
                                                GBs.Add(NextGB)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

                '________________________________________________________________________________________________________
                'In addition to the known previous bars there are quite a few different situations that will leave the 
                'the innermost bar on the bay with inadequately placed bars. We are going to find and solve a few of the 
                'most common situations, These are the situation where the previous window has multiple lights but the 
                'light is not in the opening were attempting to validate. In this case we need to loop recursivly and check
                'if we are missing the light of glass that starts at the previous opening.
                If NextWindow.glass.Count > 1 Then
                    'The Previous Window has multiple Lights of Glass. We need to check if there are any spaces between the 
                    'lights that are of consiquence to the current grille pattern. We will loop recursivly for two purposes
                    'one to be sure none of the lights of glass have their dividing bars carried over from the previous opening
                    'two be sure that we will get all of the bars that will need to be carried over.
                    '(A more simple way to look at it is if the grille patterns in the previous opening were small pains of 
                    'glass that the bars were laid out to fit panes of glass that did not have a bar between them.)
                    'Note: This is a less common situation but could happen.
                    'Note: If they happen to have a bar between them the first routine should catch the bar.
                    '
                    For N = 0 To NextWindow.glass.Count - 1
                        Dim BG As Glass, LightBetween As Boolean
                        Dim BarPosition As Single

                        'The Grille Pattern Options are NOT the main oGlass
                        'this is a prebar grabing thing so it is not important that we have the same 
                        'Grille Pattern so lets assume that since they are different objects that 
                        'They have different pattern options. (This is a major leap I know)
                        'So that means that we have to find out if there is a bar that will 
                        'be this objects responsibility to receive from the greater constraint of lights:

                        'Assume that there is no bar between the two bars.
                        LightBetween = False
                        ' Each pair of lights N < M is visited once. Light order in the collection
                        ' does not matter, because the pair is sorted by position below.
                        For M = N + 1 To NextWindow.glass.Count - 1
                            LightBetween = False


                            'Assign the valus for the before and after glass
                            If (NextWindow.glass(N).DOStartY + NextWindow.glass(N).DOHeight) < NextWindow.glass(M).DOStartY Then
                                ' BG is the upper light and NG the lower one. Lights whose Y
                                ' ranges overlap set LightBetween, and no gap bar is made for
                                ' them.
                                BG = NextWindow.glass(N)
                                NG = NextWindow.glass(M)
                            ElseIf NextWindow.glass(M).DOStartY + NextWindow.glass(M).DOHeight < NextWindow.glass(N).DOStartY Then
                                BG = NextWindow.glass(M)
                                NG = NextWindow.glass(N)
                            Else
                                'Then the two lights are in the same horizontal space. Therefore we have nothing to care about here.
                                LightBetween = True
                            End If

                            'If we make it this far we know that the two glass are not overlapping.
                            'NOTE: If the glass are rotated they need to be asigned correctly and treated differently but for another day.
                            'lets just check to see if any of the glass are in between these two. if so there will be no bar between these
                            'two to worry about

                            If LightBetween = False Then
                                ' This checks this pattern's own glass collection, not the
                                ' neighbour's. If any light sits wholly inside the gap, no bar is
                                ' synthesised for it.
                                For F = 0 To glass.Count - 1
                                    If BG.DOStartY + BG.DOHeight < glass(F).DOStartY And _
                                    glass(F).DOStartY + glass(F).DOHeight < NG.DOStartY Then
                                        LightBetween = True
                                    End If
                                Next
                            End If

                            If LightBetween = False Then
                                'We are still good so lets find out where the bar should go.
                                'Then if that postion is within our window...
                                'If so we will add the bar.

                                BarPosition = BG.DOStartY + BG.DOHeight + ((NG.DOStartY - (BG.DOStartY + BG.DOHeight)) / 2)
                                ' BarPosition is the middle of the gap between the two lights.
                                ' Example: BG ending at 20 and NG starting at 22 give 21. It is
                                ' used only if it lies strictly inside oGlass's opening.
                                If BarPosition > oGlass.DOStartY And BarPosition < oGlass.DOStartY + oGlass.DOHeight Then
                                    'We have made it this far the variable NextGB has a potential previous
                                    'bar variable now we need to make sure it does not already exist in the 
                                    'GBs list

                                    BarFound = False
                                    For Each GB In GBs
                                        If GB.DrawStartY + ((BarThickness * 3) / 4) > BarPosition And _
                                        GB.DrawStartY - ((BarThickness * 3) / 4) < BarPosition Then
                                            'This bar is similar to something already added to the list
                                            'we will not add it.
                                            BarFound = True
                                            Exit For
                                        End If
                                    Next

                                    'If this bar was never found add it to the list
                                    If Not BarFound Then
                                        ' A synthesised bar has only its Y fields set, and its X
                                        ' fields keep their defaults.
                                        NextGB = New GrilleBar
                                        NextGB.GrilleBarType = GrilleBarTypes.Horizontal
                                        NextGB.DrawStartY = BarPosition
                                        NextGB.DrawEndY = BarPosition

                                        GBs.Add(NextGB)
                                    End If

                                End If
                            End If
                        Next
                    Next
                End If


                ' AG still holds oGlass only when the glass loop above stopped on it. In that case
                ' the walk ends at the step that contains oGlass, and later steps are not read.
                If AG Is oGlass Then Exit For
            Next


        End If


        Return GBs


    End Function

    ''' <summary>
    ''' The vertical counterpart. It gathers bars from earlier steps into DOGBs and copies them into
    ''' GBs only after all steps. It then adds centre lines between windows in adjacent grid
    ''' columns.
    ''' </summary>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim n As Integer, i As Integer
        Dim GB As GrilleBar, DOGBs As New GrilleBarList, BarFound As Boolean, ValidGB As Boolean

        Dim BarThickness As Single
        Dim pv As Boolean
        Dim NewBarX As Single, J As Integer
        Dim AfterG As Glass, NextG As Glass, PreviousG As Glass, NextGB As GrilleBar
        Dim NextValue As Single, NS As [Step], NextWin As AWindow
        Dim GBs As New GrilleBarList
        Dim PrevWinLocation As Single
        Dim NextWinLocation As Single
        Dim FollowingWin As AWindow
        Dim CenterBarX As Single

        If Not grilleEngine Is Nothing Then

            BarThickness = Grilleapp.BarThickness

            For Each NS In grilleEngine.Steps
                NextWin = NS.window

                'Make sure the Previous window has a grille pattern
                If Not NextWin.Grillepattern Is Nothing Then

                    'Loop through all of the previous glass and get
                    For Each NextG In NextWin.glass
                        'If the glass is the target glass then exit this function
                        If NextG Is oGlass Then Exit For

                        PrevWinLocation = NextWin.StartX
                        NextWinLocation = PrevWinLocation + NextWin.Width


                        'Only if the Bar is with in the glass limits
                        For Each NextGB In NextWin.Grillepattern.GrilleBars
                            If NextGB.GrilleBarType <> GrilleBarTypes.Custom Then
                                'Make sure this bar is in the offset of the object in question

                                'To be a possible previous bar it needs to be with the glass limits
                                ValidGB = True
                                ' The bar's midpoint must lie strictly inside NextG on both axes
                                ' before it counts.
                                NextValue = NextGB.DrawStartX + ((NextGB.DrawEndX - NextGB.DrawStartX) / 2)

                                If NextValue > NextG.DOStartX And NextValue < NextG.DOStartX + NextG.DOWidth Then
                                    'Make sure that the bar makes it through the provided glass
                                    NextValue = NextGB.DrawStartY + ((NextGB.DrawEndY - NextGB.DrawStartY) / 2)
                                    If NextValue > NextG.DOStartY And NextValue < NextG.DOStartY + NextG.DOHeight Then
                                    Else
                                        ValidGB = False
                                    End If
                                Else
                                    ValidGB = False
                                End If

                                If ValidGB Then
                                    ' A bar counts as vertical when its start and end X agree
                                    ' within the tolerance. Its GrilleBarType is not otherwise
                                    ' checked.
                                    If (NextGB.DrawStartX + (BarThickness * 3 / 4)) > NextGB.DrawEndX And _
                                    (NextGB.DrawStartX - (BarThickness * 3 / 4)) < NextGB.DrawEndX Then
                                        If oGlass.DOStartX < NextGB.DrawStartX And oGlass.DOStartX + oGlass.DOWidth > NextGB.DrawStartX Then
                                            'We have made it this far the variable NextGB has a potential previous
                                            'bar variable now we need to make sure it does not already exist in the 
                                            'GBs list

                                            BarFound = False
                                            For Each GB In DOGBs
                                                If GB.DrawStartX + (BarThickness * 3 / 4) > NextGB.DrawStartX And _
                                                GB.DrawStartX - (BarThickness * 3 / 4) < NextGB.DrawStartX Then
                                                    'This bar is similar to something already added to the list
                                                    'we will not add it.
                                                    BarFound = True
                                                    Exit For
                                                End If
                                            Next

                                            'If this bar was never found add it to the list
                                            If Not BarFound Then
                                                DOGBs.Add(NextGB)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next

                End If

                'EMD OF THE Vertical SAME OPENING GRILLE BARS
                '__________________________________________________________________________________________________

                If NextG Is oGlass Then Exit For

                'Check to see if there are any bars in the DOGB's list
                If DOGBs.Count > 0 Then
                    'Same else is true if there are bars and if there is more than one light.
                    If NextWin.glass.Count > 1 Then

                        'The Previous Window has multiple Lights of Glass. We need to check if there are any spaces between the 
                        'lights that are of consiquence to the current grille pattern. We will loop recursivly for two purposes
                        'one to be sure none of the lights of glass have their dividing bars carried over from the previous opening
                        'two be sure that we will get all of the bars that will need to be carried over.
                        '(A more simple way to look at it is if the grille patterns in the previous opening were small pains of 
                        'glass that the bars were laid out to fit panes of glass that did not have a bar between them.)
                        'Note: This is a less common situation but could happen.
                        'Note: If they happen to have a bar between them the first routine should catch the bar.
                        '
                        For n = 0 To NextWin.glass.Count - 1

                            'The Grille Pattern Options are NOT the main oGlass
                            'this is a prebar grabing thing so it is not important that we have the same 
                            'Grille Pattern so lets assume that since they are different objects that 
                            'They have different pattern options. (This is a major leap I know)
                            'So that means that we have to find out if there is a bar that will 
                            'be this objects responsibility to receive from the greater constraint of lights:

                            'Assume that there is no bar between the two bars.
                            pv = False
                            ' The gap search runs only when this step already yielded at least one
                            ' bar in DOGBs. Pairs are visited once, with n < i.
                            For i = n + 1 To NextWin.glass.Count - 1
                                pv = False

                                'Assign the valus for the before and after glass
                                If (NextWin.glass(n).DOStartX + NextWin.glass(n).DOWidth) < NextWin.glass(i).DOStartX Then
                                    ' PreviousG is the left light and AfterG the right one. Lights
                                    ' whose X ranges overlap set pv and are skipped.
                                    PreviousG = NextWin.glass(n)
                                    AfterG = NextWin.glass(i)
                                ElseIf NextWin.glass(i).DOStartX + NextWin.glass(i).DOWidth < NextWin.glass(n).DOStartX Then
                                    PreviousG = NextWin.glass(i)
                                    AfterG = NextWin.glass(n)
                                Else
                                    'Then the two lights are in the same horizontal space. Therefore we have nothing to care about here.
                                    pv = True
                                End If

                                'If we make it this far we know that the two glass are not overlapping.
                                'NOTE: If the glass are rotated they need to be asigned correctly and treated differently but for another day.
                                'lets just check to see if any of the glass are in between these two. if so there will be no bar between these
                                'two to worry about

                                If pv = False Then
                                    ' As in the horizontal pass, a light of this pattern lying
                                    ' wholly in the gap cancels the gap bar.
                                    For J = 0 To glass.Count - 1
                                        If PreviousG.DOStartX + PreviousG.DOWidth < glass(J).DOStartX And _
                                        glass(J).DOStartX + glass(J).DOWidth < AfterG.DOStartX Then
                                            pv = True
                                        End If
                                    Next
                                End If

                                If pv = False Then
                                    'We are still good so lets find out where the bar should go.
                                    'Then if that postion is within our window...
                                    'If so we will add the bar.

                                    NewBarX = PreviousG.DOStartX + PreviousG.DOWidth + ((AfterG.DOStartX - (PreviousG.DOStartX + PreviousG.DOWidth)) / 2)


                                    'This code checks to see if there is a situation where the grille bar is in a different grille pattern
                                    For Each g As Glass In NextWin.glass
                                        'This piece checks to see if the bar is in the opening of the previous window
                                        If NewBarX >= g.DOStartX And NewBarX < g.DOStartX + g.DOWidth Then
                                            ' If the midpoint falls inside any light of the
                                            ' neighbouring window, it is glass rather than a gap,
                                            ' so no bar is made. The start edge counts as inside
                                            ' here, because the comparison is >=.
                                            pv = True
                                        End If
                                    Next


                                    If pv = False Then
                                        'Then Just now we need an additional qualifier. this bar needs to be within 
                                        If NewBarX > oGlass.DOStartX And NewBarX < oGlass.DOStartX + oGlass.DOWidth Then
                                            'We have made it this far the variable NextGB has a potential previous
                                            'bar variable now we need to make sure it does not already exist in the 
                                            'GBs list

                                            BarFound = False
                                            For Each GB In DOGBs
                                                If GB.DrawStartX + ((BarThickness * 3) / 4) > NewBarX And _
                                                GB.DrawStartX - ((BarThickness * 3) / 4) < NewBarX Then
                                                    'This bar is similar to something already added to the list
                                                    'we will not add it.
                                                    BarFound = True
                                                    Exit For
                                                End If
                                            Next

                                            'If this bar was never found add it to the list
                                            If Not BarFound Then
                                                ' A synthesised bar has only its X fields set, and
                                                ' its GrilleBarType keeps its default.
                                                NextGB = New GrilleBar

                                                'This needs to be replaced so that the line identifies what kind of bar it is
                                                NextGB.DrawStartX = NewBarX
                                                NextGB.DrawEndX = NewBarX

                                                DOGBs.Add(NextGB)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Next

            'EMD OF THE Vertical Previous Grille Bars, We will know decide if there are any Previous Bars that should be 
            'placed at an opening in the previous grille.

            For Each NextGB In DOGBs
                GBs.Add(NextGB)
            Next

            'If none of the validation catches a previous window
            '_______________________________________________________________________________________________________________
            If GBs.Count > 0 Then
                'If Grille Lines came back from this opening
                'We now know that there should be a grille line at this location
                'We are now going to validate the grille line so that there will not be a grille line at a location
                'that does not require it.
                'Loop through the windows and check to see if we are on a center line between openings

                n = 1
                ' This pass runs only when some bar was already found. Window n - 1 is paired with
                ' window n, and the last window has no follower. Only the first GridPositions
                ' entry is compared, so every window needs at least one.
                For Each NextWin In grilleEngine.Windows
                    If n <= grilleEngine.Windows.Count - 1 Then

                        FollowingWin = grilleEngine.Windows(n)
                        'We are not looking at the background window so we can loop
                        If NextWin.GridPositions(0).Column + 1 = FollowingWin.GridPositions(0).Column Then

                            ' The centre line is the middle of the gap between the two windows.
                            ' Example: a window at StartX 0 with Width 30, followed by one at
                            ' StartX 32, gives 30 + 1 = 31.
                            CenterBarX = NextWin.StartX + NextWin.Width + ((FollowingWin.StartX - NextWin.StartX - NextWin.Width) / 2)

                            'Then the windows are on the same horazontal. and the grid positions are next to each other.
                            'Therefore we have made the barN = to grille line
                            If oGlass.DOStartX < CenterBarX And oGlass.DOStartX + oGlass.DOWidth > CenterBarX Then

                                BarFound = False
                                For Each GB In GBs
                                    If GB.DrawStartX + ((BarThickness * 3) / 4) > CenterBarX And _
                                    GB.DrawStartX - ((BarThickness * 3) / 4) < CenterBarX Then
                                        'This bar is similar to something already added to the list
                                        'we will not add it.
                                        BarFound = True
                                        Exit For
                                    End If
                                Next

                                'If this bar was never found add it to the list
                                If Not BarFound Then
                                    NextGB = New GrilleBar

                                    'This needs to be replaced so that the line identifies what kind of bar it is
                                    NextGB.DrawStartX = CenterBarX
                                    NextGB.DrawEndX = CenterBarX

                                    GBs.Add(NextGB)
                                End If
                            End If
                        End If
                    End If
                    n += 1
                Next
            End If
        End If


        Return GBs

    End Function

    ''' <summary>
    ''' The kind of check is chosen from the first bar's type only.
    ''' </summary>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByVal oGBs As GrilleBarList) As Boolean
        Dim BarNumber As Integer, Position As Single, DOStartY As Single
        Dim DOHeight As Single, Start As Single, Ending As Single
        Dim MinDistance As Single, BarThickness As Single, NextValue As Single

        Dim Offset As Single
        Dim i As Integer
        Dim GB As GrilleBar

        ' With an empty list the result is never assigned, so the function returns False, the
        ' Boolean default.
        If oGBs.Count > 0 Then

            MinDistance = Grilleapp.MinDistance
            BarThickness = Grilleapp.BarThickness
            Offset = BarThickness

            ValidatePreviousGrilleBars = True

            If oGBs(0).GrilleBarType = GrilleBarTypes.Horizontal Then
                GetDOHeight(oGlass, DOStartY, DOHeight)

                For Each GB In oGBs
                    NextValue = GB.DrawStartY
                    If window.WindowType = WindowTypes.TypeA Then
                        ' Only TypeA windows are tested. Each bar's edge, half a thickness from
                        ' its centre, must stay at least MinDistance from both ends of the
                        ' opening. Example: DOStartY 10, a bar at 12, thickness 1 and MinDistance
                        ' 2 give 12 - 10 - 0.5 = 1.5, which fails.
                        If NextValue - DOStartY - (BarThickness / 2) < MinDistance Or _
                        DOStartY + DOHeight - NextValue - BarThickness / 2 < MinDistance Then
                            ValidatePreviousGrilleBars = False
                        End If
                    End If

                    If Not ValidatePreviousGrilleBars Then Exit For
                Next

            Else
                GetDOWidth(oGlass, Start, Ending)

                For Each GB In oGBs
                    Position = GB.DrawStartX
                    If Position - Start < MinDistance Or _
                    Start + Ending - Position < MinDistance Then
                        ValidatePreviousGrilleBars = False
                    End If
                    If Not ValidatePreviousGrilleBars Then Exit For
                Next

                If ValidatePreviousGrilleBars Then
                    'Validate that this bar will make it and wont be too close to all of the others
                    'To start the list the barnumber is 0 in this case because they are all potentials.

                    BarNumber = oGBs.Count
                    i = BarNumber + 1

                End If
            End If


        End If

    End Function

    ''' <summary>
    ''' Turns each selected connection point whose X lies strictly inside oGlass into a vertical bar
    ''' at that X. Nothing entries and points exactly on an edge are skipped, and the Y fields keep
    ''' their defaults.
    ''' </summary>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList
        Dim GB As GrilleBar, GBs As New GrilleBarList, CP As Point

        For Each CP In SelectedConnectionPoints


            If Not (CP Is Nothing) Then

                If CP.X > oGlass.DOStartX And CP.X < (oGlass.DOStartX + oGlass.DOWidth) Then
                    GB = New GrilleBar
                    GB.DrawStartX = CP.X
                    GB.DrawEndX = CP.X
                    GB.GrilleBarType = GrilleBarTypes.Vertical
                    GBs.Add(GB)
                End If

            End If

        Next

        Return GBs


    End Function

    ''' <summary>
    ''' DO_Count counts every light in this pattern, not just oGlass. With only one light, the
    ''' perimeter choice is hidden.
    ''' </summary>
    Private Sub SetStandardOptions(ByVal oGlass As Glass)
        'Here we are going to set up the standard buttons
        'based upon the number of lights of glass
        Dim DO_Count As Integer = glass.Count
        Dim Q As Question

        Q = oGlass.Questions("Grille Division Type")

        ' Q is used without a Nothing check, so every glass must carry a "Grille Division Type"
        ' question.
        If Not Q.Answers("Typical Perimeter") Is Nothing Then
            'We are going to check if typical perimeter is an option
            If DO_Count = 1 Then
                Q.Answers("Typical Perimeter").Visible = False
                ' A hidden answer must not stay selected, so it falls back to "Typical".
                If Q.CurrentStringValue = "Typical Perimeter" Then Q.CurrentAnswer = Q.Answers("Typical")
            Else
                If JoineryI.PerimeterValid Then
                    Q.Answers("Typical Perimeter").Visible = True
                Else
                    Q.Answers("Typical Perimeter").Visible = False
                    If Q.CurrentStringValue = "Typical Perimeter" Then Q.CurrentAnswer = Q.Answers("Typical")
                End If
            End If
        End If
        'This answer is always set to perimeter.
        If JoineryI.StandardType = GP3.StandardOptions.Perimeter Then

            'This is a perimiter Grille Pattern
            If InStr(Q.DisplayName, "Lower", CompareMethod.Text) > 0 Then
                'Is A Lower
                oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                ' This chain tests the display name with case-insensitive substrings in the order
                ' Lower, Upper, Left, Right, Center. A name containing both Upper and Left
                ' therefore takes the Upper defaults.
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Bottom Only")

            ElseIf InStr(Q.DisplayName, "Upper", CompareMethod.Text) > 0 Then
                'Is a Upper Light
                oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top Only")

            ElseIf InStr(Q.DisplayName, "Left", CompareMethod.Text) > 0 Then
                'Is a Left Light
                oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left Only")
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

            ElseIf InStr(Q.DisplayName, "Right", CompareMethod.Text) > 0 Then
                'Is a Right Light
                oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Right Only")
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

            ElseIf InStr(Q.DisplayName, "Center", CompareMethod.Text) > 0 Then
                'Is a Center
                oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("None")
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

            Else
                'We are assuming that the light in question is the typical perimeter grill pattern
                oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

            End If
        Else
            'We are assuming that the light in question is the typical perimeter grill pattern
            Q = oGlass.Questions("Vertical Bars")
            ' Any non-perimeter standard type gets the same defaults, whatever the light's
            ' position.
            Q.CurrentAnswer = Q.Answers("Left & Right")
            Q = oGlass.Questions("Horizontal Bars")
            Q.CurrentAnswer = Q.Answers("Top & Bottom")

        End If

    End Sub

    ''' <summary>
    ''' Shows the daylight-opening or bar-spacing questions only on lights that share the last
    ''' light's start point, and only when some light uses a Custom division.
    ''' </summary>
    Private Sub SetDOSizeVisibility(ByVal DOSizing As Boolean)
        'if this is available then all of the glass starting at the same point as the last glass has the size available to it.
        Dim Available As Boolean, AtStart As Boolean, g As Glass

        For Each g In glass
            ' CompareMethod.Binary is case-sensitive, so only "Custom" with that exact casing
            ' enables the questions.
            If InStr(g.Questions("Grille Division Type").CurrentStringValue, "Custom", CompareMethod.Binary) > 0 Then
                Available = True
                Exit For
            End If
        Next

        For Each g In glass

            'Determine if the DO in Question is the last DO on the Lefft Side
            'of the Current Step.              
            AtStart = False
            If g.StartX = glass.Item(glass.Count - 1).StartX And g.StartY = glass.Item(glass.Count - 1).StartY Then
                ' AtStart is True only for glass that shares the last light's start point.
                AtStart = True
            End If

            'Find out if the DO is available in the library and if the DO is the last one on the left side

            g.Questions("Vertical Bar Daylight Opening").Visible = False
            ' Every question is hidden first and then shown again only where it qualifies. Each
            ' call therefore recomputes visibility from scratch.
            g.Questions("Horizontal Bar Daylight Opening").Visible = False
            g.Questions("Bar to Bar Daylight Opening").Visible = False

            If Not g.Questions("Grille Bar Spacing") Is Nothing Then
                g.Questions("Grille Bar Spacing").Visible = False
            End If


            If AtStart And Available Then
                ' DOSizing picks the three daylight-opening questions. Otherwise "Grille Bar
                ' Spacing" is shown, but only where the question exists.
                If DOSizing = True Then
                    g.Questions("Vertical Bar Daylight Opening").Visible = True
                    g.Questions("Horizontal Bar Daylight Opening").Visible = True
                    g.Questions("Bar to Bar Daylight Opening").Visible = True
                Else
                    If Not g.Questions("Grille Bar Spacing") Is Nothing Then
                        g.Questions("Grille Bar Spacing").Visible = True
                    End If

                End If
            End If

        Next
    End Sub


#End Region

End Class
