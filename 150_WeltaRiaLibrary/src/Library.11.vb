' Sizes the frames of the windows and mulls inside a windowset for three shapes: a quarter-round
' arc, a right triangle and a trapezoid. Each fill routine reads the windowset's StartX, Width,
' Height and Dimensions entries and writes results into each window's Dimensions. It then gives
' each mull a Height and passes it a Mull.Radius or Mull.Slope through SetShape. Facing decides
' which side is the arc centre or the low end, and every distance is measured from that side. The
' rest of the file holds lookups for glass position, bow or bay windowsets and current question
' answers.
Option Strict Off
Option Explicit On


Imports System.Data.OleDb
Imports System.Math

Partial Public Class Library
    Inherits VSALibrary


    'Name: FillQuarterRoundAboveSpringline
    'Inputs: AWindowset windowset
    'Returns: none
    'Description: Use the Windowset's Frame Sizes to update the Windows and Mulls' Frame Sizes
    Public Sub FillQuarterRoundAboveSpringline(ByVal windowset As AWindowset)
        Dim myMull As Mull
        Dim myWindow As Window
        Dim MullStartAngle, MullEndAngle As Double
        Dim MullPoint As Mull.Radius

        ' Both sizes must be positive; otherwise windows are left untouched and only mull heights
        ' are reset to zero.
        If windowset.Width > 0 And windowset.Height > 0 Then
            'Windows

            For Each myWindow In windowset.Windows
                Select Case myWindow.WindowType
                    ' For a window 30 wide and 50 high this gives Frame Radius 30 and Frame Short
                    ' Side 50 - 30 = 20, since the offset is forced to zero first.
                    Case WindowTypes.C_QTRED_RECT
                        myWindow.Dimensions("Frame Radius Point Offset").Value = 0
                        myWindow.Dimensions("Frame Height").Value = windowset.Height
                        myWindow.Dimensions("Frame Radius").Value = (myWindow.Width - myWindow.Dimensions("Frame Radius Point Offset").Value)
                        myWindow.Dimensions("Frame Short Side").Value = myWindow.Height - myWindow.Dimensions("Frame Radius").Value
                    Case WindowTypes.C_QTRED_RECT_CIRC
                        ' Frame X-Axis is the gap between the window's edge nearer the arc centre
                        ' and the windowset edge on that side, so facing left measures from the
                        ' right edge.
                        If windowset.Facing = FacingTypes.Left Then
                            myWindow.Dimensions("Frame X-Axis").Value = windowset.StartX + windowset.Width - myWindow.StartX - myWindow.Width
                        Else
                            myWindow.Dimensions("Frame X-Axis").Value = myWindow.StartX - windowset.StartX
                        End If

                        ' The centre sits Overall Frame Short Side above the windowset bottom, so
                        ' subtracting a negative Y-Axis adds the short side back onto each arc
                        ' height.
                        myWindow.Dimensions("Frame Y-Axis").Value = -windowset.Dimensions("Overall Frame Short Side").Value
                        myWindow.Dimensions("Frame Radius").Value = windowset.Width
                        ' With radius 40, X-Axis 0, window width 24 and overall short side 10:
                        ' Frame Height = 40 + 10 = 50 and Frame Short Side = sqrt(1600 - 576) + 10
                        ' = 42.
                        myWindow.Dimensions("Frame Height").Value = Sqrt(Pow(myWindow.Dimensions("Frame Radius").Value, 2) - Pow(myWindow.Dimensions("Frame X-Axis").Value, 2)) - myWindow.Dimensions("Frame Y-Axis").Value
                        myWindow.Dimensions("Frame Short Side").Value = Sqrt(Pow(myWindow.Dimensions("Frame Radius").Value, 2) - Pow(myWindow.Dimensions("Frame X-Axis").Value + myWindow.Width, 2)) - myWindow.Dimensions("Frame Y-Axis").Value
                End Select

            Next

            'Mulls
            For Each myMull In windowset.mulls
                ' A new Radius is built per mull because each one is handed to SetShape.
                MullPoint = New Mull.Radius()
                If windowset.Facing() = FacingTypes.Left Then
                    ' Facing left puts the arc centre on the windowset's right edge at springline
                    ' height, with the full windowset width as radius.
                    MullPoint.XCenter = windowset.StartX + windowset.Width
                    MullPoint.YCenter = windowset.StartY + windowset.Dimensions("Overall Frame Short Side").Value
                    MullPoint.MullRadius = windowset.Width
                    ' Acos needs a ratio within -1..1, so the mull must lie within one radius of
                    ' the centre; the far edge gives the smaller angle here.
                    MullStartAngle = Acos((myMull.StartX + myMull.Width - MullPoint.XCenter) / MullPoint.MullRadius)
                    MullEndAngle = Acos((myMull.StartX - MullPoint.XCenter) / MullPoint.MullRadius)
                    ' Height is taken at the mull edge nearer the centre, where the arc is
                    ' highest, plus the straight short side below the springline.
                    myMull.Height = Sqrt(Pow(MullPoint.MullRadius, 2) - Pow(MullPoint.XCenter - (myMull.StartX + myMull.Width), 2)) + windowset.Dimensions("Overall Frame Short Side").Value
                Else
                    MullPoint.XCenter = windowset.StartX
                    MullPoint.YCenter = windowset.StartY + windowset.Dimensions("Overall Frame Short Side").Value
                    MullPoint.MullRadius = windowset.Width
                    ' Facing right with StartX 0, width 40 and a mull at 20 wide 2: start = pi -
                    ' acos(-0.55) ≈ 0.988 and end = pi - acos(-0.5) ≈ 1.047 radians, and the
                    ' height is sqrt(1600 - 400) ≈ 34.64 plus the short side.
                    MullStartAngle = PI - Acos((MullPoint.XCenter - myMull.StartX - myMull.Width) / MullPoint.MullRadius)
                    MullEndAngle = PI - Acos((MullPoint.XCenter - myMull.StartX) / MullPoint.MullRadius)
                    myMull.Height = Sqrt(Pow(MullPoint.MullRadius, 2) - Pow(myMull.StartX - windowset.StartX, 2)) + windowset.Dimensions("Overall Frame Short Side").Value
                End If
                MullPoint.StartAngle = MullStartAngle
                ' EndAngle is stored as the sweep from the start angle, not as an absolute angle;
                ' in the example above it is about 0.059.
                MullPoint.EndAngle = MullEndAngle - MullStartAngle
                myMull.SetShape(MullPoint)
            Next
        Else
            For Each myMull In windowset.mulls
                myMull.Height = 0
            Next
        End If
    End Sub
    'Name: FillRightTriangle
    'Inputs: AWindowset windowset
    'Returns: none
    'Description: Use the Windowset's Frame Sizes to update the Windows and Mulls' Frame Sizes
    Public Sub FillRightTriangle(ByVal windowset As AWindowset)
        Dim myMull As Mull
        Dim myWindow As Window
        Dim DimensionSlope, TallSideMull As Single
        Dim myMullSlope As Mull.Slope

        If windowset.Width > 0 And windowset.Height > 0 Then
            ' Rise per unit of width along the hypotenuse, held as Single.
            DimensionSlope = windowset.Height / windowset.Width
            For Each myWindow In windowset.Windows
                myWindow.Facing = windowset.Facing
                ' Scales the full hypotenuse length by the window's share of the width, giving the
                ' sloped head length over this window.
                myWindow.Dimensions("Frame Head Length").Value = myWindow.Width * Sqrt(Pow(windowset.Width, 2) + Pow(windowset.Height, 2)) / windowset.Width
                If windowset.Facing() = FacingTypes.Left Then
                    ' Facing left the triangle rises to the right. With width 60, height 30 (slope
                    ' 0.5) and a window 20 wide starting 20 in, the height is 40 * 0.5 = 20 and
                    ' the head length is about 22.36.
                    myWindow.Dimensions("Frame Height").Value = (myWindow.StartX + myWindow.Width - windowset.StartX) * DimensionSlope
                Else
                    myWindow.Dimensions("Frame Height").Value = (windowset.StartX + windowset.Width - myWindow.StartX) * DimensionSlope
                End If
                ' Stored in radians, the same for every window.
                myWindow.Dimensions("Frame Pitch Angle").Value = Atan(DimensionSlope)
                If myWindow.WindowType = WindowTypes.C_TRIANGULAR Then
                    ' Only plain triangular windows get a short side: the height at their low
                    ' edge.
                    myWindow.Dimensions("Frame Short Side").Value = myWindow.Height - (myWindow.Width * DimensionSlope)
                End If
            Next
            ' The triangle starts at zero height, so the mull base is zero.
            TallSideMull = 0
            For Each myMull In windowset.mulls
                myMullSlope = New Mull.Slope()
                myMullSlope.Facing = windowset.Facing()
                If windowset.Facing() = FacingTypes.Left Then
                    ' Facing left, the short side is at the mull's left edge and the tall side is
                    ' one mull width further up the slope; facing right mirrors this from the
                    ' right edge.
                    myMullSlope.ShortSide = TallSideMull + ((myMull.StartX - windowset.StartX) * DimensionSlope)
                    myMullSlope.TallSide = myMullSlope.ShortSide + (myMull.Width * DimensionSlope)
                Else
                    myMullSlope.TallSide = TallSideMull + (((windowset.StartX + windowset.Width) - myMull.StartX) * DimensionSlope)
                    myMullSlope.ShortSide = myMullSlope.TallSide - (myMull.Width * DimensionSlope)
                End If
                myMull.Height = myMullSlope.TallSide
                myMull.SetShape(myMullSlope)
            Next
        Else
            For Each myMull In windowset.mulls
                myMull.Height = 0
            Next
        End If
    End Sub
    'Name: FillTrapezoid
    'Inputs: AWindowset windowset
    'Returns: none
    'Description: Use the Windowset's Frame Sizes to update the Windows and Mulls' Frame Sizes
    Public Sub FillTrapezoid(ByVal windowset As AWindowset)
        Dim myMull As Mull
        Dim myWindow As Window
        Dim DimensionSlope, ShortSideMull, TallSideMull As Single
        Dim myMullSlope As Mull.Slope

        ' Checks the named overall dimensions rather than Width and Height, and also needs a
        ' positive short side.
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
            ' Only the part above the short side slopes. Width 60, height 40 and short side 20
            ' give a slope of 1/3.
            DimensionSlope = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Overall Frame Width").Value
            ShortSideMull = windowset.Dimensions("Overall Frame Short Side").Value
            For Each myWindow In windowset.Windows
                If windowset.Facing() = FacingTypes.Left Then
                    ' In that example a window starting 30 in and 30 wide, facing left, gets short
                    ' side 20 + 10 = 30 and Frame Height 30 + 10 = 40.
                    myWindow.Dimensions("Frame Short Side").Value = ShortSideMull + ((myWindow.StartX - windowset.StartX) * DimensionSlope)
                Else
                    myWindow.Dimensions("Frame Short Side").Value = ShortSideMull + (((windowset.StartX + windowset.Width) - myWindow.StartX - myWindow.Width) * DimensionSlope)
                End If
                myWindow.Dimensions("Frame Height").Value = myWindow.Dimensions("Frame Short Side").Value + (myWindow.Width * DimensionSlope)
                ' Head length is the hypotenuse of the window's rise (its Height minus its short
                ' side) and its width.
                myWindow.Dimensions("Frame Head Length").Value = System.Math.Sqrt((Pow((myWindow.Height - myWindow.Dimensions("Frame Short Side").Value), 2) + Pow(myWindow.Width, 2)))
                myWindow.Dimensions("Frame Pitch Angle").Value = Atan(DimensionSlope)
            Next
            ' Despite its name this is the trapezoid's base short side, added beneath each mull's
            ' sloped rise.
            TallSideMull = windowset.Dimensions("Overall Frame Short Side").Value
            For Each myMull In windowset.mulls
                myMullSlope = New Mull.Slope()
                myMullSlope.Facing = windowset.Facing()
                If windowset.Facing() = FacingTypes.Left Then
                    myMullSlope.ShortSide = TallSideMull + ((myMull.StartX - windowset.StartX) * DimensionSlope)
                    myMullSlope.TallSide = myMullSlope.ShortSide + (myMull.Width * DimensionSlope)
                Else
                    myMullSlope.TallSide = TallSideMull + (((windowset.StartX + windowset.Width) - myMull.StartX) * DimensionSlope)
                    myMullSlope.ShortSide = myMullSlope.TallSide - (myMull.Width * DimensionSlope)
                End If
                myMull.Height = myMullSlope.TallSide
                myMull.SetShape(myMullSlope)
            Next
        Else
            For Each myMull In windowset.mulls
                myMull.Height = 0
            Next
        End If
    End Sub
    Public Function GetGlassLocation(ByVal window As Window, ByVal oGlass As Glass) As Library.Location
        Dim i As Integer
        ' Zero glass gives empty arrays, so the loop below never runs and Full is returned.
        Dim GlassXArray(window.glass.Count - 1) As Single
        Dim GlassYArray(window.glass.Count - 1) As Single
        For i = 0 To window.glass.Count - 1
            GlassXArray(i) = window.glass.Item(i).StartX
            GlassYArray(i) = window.glass.Item(i).StartY
        Next
        If window.glass.Count > 1 Then
            ' X and Y positions are sorted separately, so an index is the rank of this pane's
            ' coordinate, not a pane number.
            Array.Sort(GlassXArray)
            Array.Sort(GlassYArray)
        End If

        ' Full stays the result when there is no parent windowset, no coordinate matches, or the
        ' rank and count fall outside the cases below.
        GetGlassLocation = Library.Location.Full

        If Not window.ParentWindowset Is Nothing Then
            For i = 0 To UBound(GlassYArray)
                ' Windowsets whose name contains "Hung" are ranked vertically: the lowest StartY
                ' is Bottom, the highest is Top and any between is Center.
                If InStr(window.ParentWindowset.Name, "Hung") > 0 Then
                    If GlassYArray(i) = oGlass.StartY Then
                        ' Index 0 is tested first, so a single pane in a hung windowset comes out
                        ' Bottom rather than Full.
                        If i = 0 Then
                            GetGlassLocation = Library.Location.Bottom
                            Exit For
                        ElseIf i = UBound(GlassYArray) Then
                            GetGlassLocation = Library.Location.Top
                            Exit For
                        Else
                            GetGlassLocation = Library.Location.Center
                            Exit For
                        End If
                    End If
                Else
                    ' Coordinates are compared for exact equality, and with duplicate values the
                    ' first matching rank wins.
                    If GlassXArray(i) = oGlass.StartX Then
                        ' Rank and pane count together pick the horizontal slot. For example, rank
                        ' 1 of 3 is Center and rank 1 of 4 is Left_Center, while rank 4 or more
                        ' keeps Full.
                        Select Case i
                            Case 0
                                GetGlassLocation = Library.Location.Left
                            Case 1
                                Select Case window.glass.Count
                                    Case 2
                                        GetGlassLocation = Library.Location.Right
                                    Case 3
                                        GetGlassLocation = Library.Location.Center
                                    Case 4
                                        GetGlassLocation = Library.Location.Left_Center
                                End Select
                            Case 2
                                Select Case window.glass.Count
                                    Case 3
                                        GetGlassLocation = Library.Location.Right
                                    Case 4
                                        GetGlassLocation = Library.Location.Right_Center
                                End Select
                            Case 3
                                GetGlassLocation = Library.Location.Right
                        End Select
                        ' Leaves on the first X match, whether or not a slot was assigned.
                        Exit Function
                    End If
                End If
            Next
        End If
    End Function

    Public Function OperationQName(ByVal window As AWindow) As String
        ' Returns the same question name for every window; the argument is not read.
        OperationQName = "Handing"
    End Function
    Public Function IsBow(ByVal windowset As AWindowset) As Boolean
        ' True when the display name contains "Bow" anywhere.
        IsBow = InStr(windowset.DisplayName, "Bow") > 0
    End Function
    Public Function IsBow(ByVal window As AWindow) As Boolean
        ' A window without a parent windowset returns the Boolean default, False; IsBay below
        ' behaves the same way.
        If Not IsNothing(window.ParentWindowset) Then
            IsBow = IsBow(window.ParentWindowset)
        End If
    End Function
    Public Function IsBay(ByVal windowset As AWindowset) As Boolean
        IsBay = InStr(windowset.DisplayName, "Bay") > 0
    End Function
    Public Function IsBay(ByVal window As AWindow) As Boolean
        If Not IsNothing(window.ParentWindowset) Then
            IsBay = IsBay(window.ParentWindowset)
        End If
    End Function
    Public Function GetQuestionCurrentAnswer(ByVal window As AWindow, ByVal GroupName As String, ByVal QuestionName As String) As String
        ' Each level is checked for Nothing before going deeper. If any level is Nothing, the
        ' String result is left at Nothing.
        If Not IsNothing(window.QuestionGroups.Item(GroupName)) Then
            If Not IsNothing(window.QuestionGroups.Item(GroupName).Questions.Item(QuestionName)) Then
                If Not IsNothing(window.QuestionGroups.Item(GroupName).Questions.Item(QuestionName).CurrentAnswer) Then
                    GetQuestionCurrentAnswer = window.QuestionGroups.Item(GroupName).Questions.Item(QuestionName).CurrentAnswer.StringValue
                End If
            End If
        End If
    End Function

    Public Function GetQuestionCurrentAnswer(ByVal oga As AGrilleApp, ByVal QuestionName As String) As String
        ' Same Nothing-guarded lookup for a grille app, whose questions are not grouped.
        If Not IsNothing(oga.Questions.Item(QuestionName)) Then
            If Not IsNothing(oga.Questions.Item(QuestionName).CurrentAnswer) Then
                GetQuestionCurrentAnswer = oga.Questions.Item(QuestionName).CurrentAnswer.StringValue
            End If
        End If
    End Function

End Class
