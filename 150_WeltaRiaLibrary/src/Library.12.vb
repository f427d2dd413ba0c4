' Works out which dimension inputs each window in a windowset shows and whether each is entered by
' hand or calculated, using the windowset's GrowSize flag, the call-out answers, the venting
' answers and the window's shape. It also supplies helpers that set facing, decide whether a
' window operates, pick a glass pane by position, find the group that owns a question, set the
' product type from WSID, and convert between angle, opening width, frame width and projection.
' Dimensions, question groups and questions are all looked up by backend name strings, and the
' dimension pass calls Operating for full-circle and polygon windows.
Imports System.Math
Imports System.Data.SqlClient



Imports ZALDETIA.CommonLibrary
Partial Public Class Library : Inherits VSALibrary

#Region "Windowset Functions"

    ''' <summary>
    ''' Runs one pass per window and makes every decision from the window's current answers, so it
    ''' can be called again after any answer changes and will give the same visibility without
    ''' depending on the previous state.
    ''' </summary>
    Private Sub ValidateWindowDimensions(ByVal windowset As AWindowset)

        Dim oWindow As Window
        Dim oDimension As Dimension
        Dim oAnswer As Answer
        Dim strAnswer As String

            For Each oWindow In windowset.Windows
                ' The counters are reset per window, so call-out dimensions on one window never
                ' depend on the answers of another.
                Dim countWidths As Integer = 0
                Dim countHeights As Integer = 0

            'Figure out how many call specifications are active 
            oDimension = oWindow.Dimensions("Call Width")
            ' Counts only answers that are visible, positive and not the "Custom" choice. For
            ' example, if the answers are 24 and 36 (both visible), 0, and Custom, the count is 2.
            If oDimension IsNot Nothing Then
                For Each oAnswer In oDimension.Answers
                    'Make sure the answer's visible and it relates to an actual call out
                    If oAnswer.Visible = True And oAnswer.FloatValue > 0 And oAnswer.BackendName <> "Custom" Then
                        countWidths += 1
                    End If
                Next
            End If

            ' Applies the same counting rule as for widths; this count also controls the "Call
            ' Out" dimension.
            oDimension = oWindow.Dimensions("Call Height")
            If oDimension IsNot Nothing Then
                For Each oAnswer In oDimension.Answers
                    'Make sure the answer's visible and it relates to an actual call out
                    If oAnswer.Visible = True And oAnswer.FloatValue > 0 And oAnswer.BackendName <> "Custom" Then
                        countHeights += 1
                    End If
                Next
            End If

            If oWindow.QuestionGroups("Unit Type") IsNot Nothing Then
                If oWindow.QuestionGroups("Unit Type").Questions("Operation / Venting") IsNot Nothing Then
                    strAnswer = oWindow.QuestionGroups("Unit Type").Questions("Operation / Venting").CurrentStringValue
                End If
            End If

            'Hide all dimensions as a reset, then show the ones that apply
            For Each oDimension In oWindow.Dimensions

                ' Each dimension is hidden before the two Select blocks run, so either block can
                ' only turn it on. The one exception is "Venting Frame Width", which the shape
                ' block sets again explicitly.
                oDimension.Visible = False

                Select Case oDimension.BackendName
                    ' Slab dimensions are shown for every window, whatever its shape or answers.
                    Case "Slab Width", "Slab Height"
                        oDimension.Visible = True

                    Case "Call Width"
                        ' Call widths appear only when the windowset can grow and at least one
                        ' real call-out width answer was counted above.
                        If windowset.GrowSize = True And countWidths > 0 Then
                            oDimension.Visible = True
                        End If

                    ' "Call Out" depends on the height count rather than the width count.
                    Case "Call Height", "Call Out"

                        If windowset.GrowSize = True And countHeights > 0 Then
                            oDimension.Visible = True
                        End If

                    Case "Venting Frame Proportion", "Custom Venting Frame Proportion"
                        ' The loop variable is borrowed here to reach both proportion dimensions
                        ' and is restored afterwards, so the shape block and the logic-mode block
                        ' below still act on the dimension being iterated.
                        Dim oCurrentDimension As Dimension = oDimension
                        If Not IsNothing(oWindow.Dimensions("Venting Frame Proportion")) Then
                            Dim handing As String = GetQuestionCurrentAnswer(oWindow, "Unit Type", "Handing")
                            ' For any other handing, both proportion dimensions stay hidden from
                            ' the reset. Because the dimension currently being visited has just
                            ' been reset, whichever proportion dimension comes later in the
                            ' collection runs this logic again, so the outcome does not depend on
                            ' collection order.
                            If handing = "Single Hung" OrElse handing = "Double Hung" OrElse handing = "Fixed" Then

                                oDimension = oWindow.Dimensions("Venting Frame Proportion")
                                If IsNothing(oDimension) = False Then
                                    oDimension.Visible = True
                                End If

                                'Do this only if Custom Venting Frame Proportion Dimension exists
                                oDimension = oWindow.Dimensions("Custom Venting Frame Proportion")
                                If IsNothing(oDimension) = False Then
                                    'Only show the custom venting frame proportion dimension if Venting Frame Proportion = "Custom"
                                    If GetDimensionCurrentAnswer(oWindow, "Venting Frame Proportion") = "Custom" Then
                                        oDimension.Visible = True
                                    Else
                                        oDimension.Visible = False
                                    End If

                                End If
                            End If

                            'Reset oDimension
                            oDimension = oCurrentDimension
                        End If

                End Select

                ' The second pass adds the frame measurements each shape needs. A dimension not
                ' named for the window's type keeps the visibility set by the first pass.
                Select Case oWindow.WindowType

                    Case WindowTypes.Triangle, WindowTypes.TriangleLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Radius"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Trapezoid, WindowTypes.TrapezoidLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", "Frame Radius"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Pentagon, WindowTypes.PentagonLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", "Frame Radius"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Rectangle, WindowTypes.ArchTop, _
                        WindowTypes.FigA, WindowTypes.FigB
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Radius"
                                oDimension.Visible = True
                            ' These cases have no body, so call-out visibility here is left
                            ' exactly as the GrowSize and count checks set it.
                            Case "Call Width", "Call Height", "Call Out"

                        End Select

                    Case WindowTypes.QuarterArch, WindowTypes.QuarterArchLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", "Frame Radius"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.CircleTop, WindowTypes.CircleTopLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Minor Radius", _
                                 "Frame Major Radius"
                                oDimension.Visible = True
                        End Select


                    Case WindowTypes.EyeTop, WindowTypes.EyeTopLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", _
                                 "Frame Minor Radius", "Frame Major Radius"
                                oDimension.Visible = True
                            Case "Call Width", "Call Height", "Call Out"

                        End Select


                    Case WindowTypes.IsoscelesTriangle
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Radius"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Ellipse
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Minor Radius", _
                                 "Frame Major Radius"
                                oDimension.Visible = True
                        End Select

                    ' Only the full-circle and polygon shapes get sash and meeting-rail handling;
                    ' they rely on Operating to tell whether the unit has a moving sash.
                    Case WindowTypes.FullCircle, WindowTypes.Polygon
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height"
                                oDimension.Visible = True
                            Case "Sash Split"
                                If Operating(oWindow) = True Then
                                    oDimension.Visible = True
                                End If
                            ' Venting frame width is shown and unlocked only while a "Sash Split"
                            ' dimension exists with a value of zero or less. If "Sash Split" is
                            ' missing, it stays hidden and locked.
                            Case "Venting Frame Width"
                                oDimension.Visible = False
                                oDimension.Locked = True
                                If oWindow.Dimensions("Sash Split") IsNot Nothing Then
                                    If oWindow.Dimensions("Sash Split").Value <= 0 Then
                                        oDimension.Visible = True
                                        oDimension.Locked = False
                                    End If
                                End If
                            Case "Custom Meeting Rail"
                                If Operating(oWindow) = True Then
                                    oDimension.Visible = True

                                    ' The meeting rail is always locked. A positive sash split
                                    ' pins it to a set value; no split, or a missing "Sash Split"
                                    ' dimension, lets it scale automatically.
                                    If oWindow.Dimensions("Sash Split") IsNot Nothing AndAlso oWindow.Dimensions("Sash Split").Value > 0 Then
                                        oDimension.Locked = True
                                        oDimension.CommonLocked = CommonLock.SetToValue
                                    Else
                                        oDimension.Locked = True
                                        oDimension.CommonLocked = CommonLock.AutoScale
                                    End If
                                End If

                        End Select

                    Case WindowTypes.Hexagon, WindowTypes.HexagonLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Head Length"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Gable, WindowTypes.GableLefty
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", _
                                 "Frame Head Length"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Pitched_Left, WindowTypes.Pitched_Right
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", _
                                 "Frame Head Length", "Frame Pitched Head Length"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.TrapezoidTop
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Side Length"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.Pitched_TopLeft, WindowTypes.Pitched_TopRight
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Side Length", _
                                 "Frame Head Length", "Frame Pitch Offset"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.PitchedTrapezoid
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Pitch Offset"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.SidelightCenter
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Head Length"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.SidelightRightCut
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Minor Radius", _
                                 "Frame Major Radius"
                                oDimension.Visible = True
                            Case "Call Width", "Call Height", "Call Out"

                        End Select

                    Case WindowTypes.EyeTopCenter
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Short Side", _
                                 "Frame Minor Radius", "Frame Major Radius"
                                oDimension.Visible = True
                        End Select

                    Case WindowTypes.PlantShelf
                        Select Case oDimension.BackendName
                            Case "Frame Width", "Frame Height", "Frame Radius", _
                                 "Frame Center Height"
                                oDimension.Visible = True
                        End Select


                    Case Else
                End Select

                ' Only visible dimensions get a logic mode, so hidden ones keep whatever mode they
                ' already had.
                If oDimension.Visible = True Then
                    'set the default value to manual or automatic mode
                    Select Case oWindow.WindowType
                        ' For full circles and ellipses, every visible dimension is manual.
                        Case WindowTypes.FullCircle, WindowTypes.Ellipse
                            oDimension.CommonLogicValue = CommonLogicValues.Manual
                        Case Else
                            ' For other shapes, frame width and the call-out dimensions are
                            ' entered by hand and all other visible frame measurements are
                            ' calculated, for example frame height on a rectangle.
                            If oDimension.BackendName = "Frame Width" Or oDimension.BackendName = "Call Width" _
                            Or oDimension.BackendName = "Call Height" Or oDimension.BackendName = "Call Out" Then
                                oDimension.CommonLogicValue = CommonLogicValues.Manual
                            Else
                                oDimension.CommonLogicValue = CommonLogicValues.Auto
                            End If

                    End Select


                End If
            Next
        Next
    End Sub

#End Region

#Region "Other Functions"


    ''' <summary>
    ''' ParentWindowset must be set, because it is dereferenced without a check.
    ''' </summary>
    Public Sub SetGenericWindowFacing(ByVal window As AWindow, Optional DefaultFacing As FacingTypes = FacingTypes.Left)
        ' A windowset facing of Left cannot be told apart from no preference, so Left always gives
        ' way to DefaultFacing. With DefaultFacing set to Right and a Left windowset, the window
        ' ends up facing Right.
        If window.ParentWindowset.Facing <> FacingTypes.Left Then
            window.Facing = window.ParentWindowset.Facing
        Else
            window.Facing = DefaultFacing
        End If
    End Sub


    ''' <summary>
    ''' Returns True only for the five venting answers listed below. Any other answer, including an
    ''' unanswered question, counts as not operating.
    ''' </summary>
    Public Function Operating(ByVal window As AWindow) As Boolean

        Operating = False

        Dim vent As String = GetQuestionCurrentAnswer(window, "Unit Type", "Venting Configuration")
        Select Case vent
            Case "Double Hung", "Single Hung", "Left", "Right", "Operating"
                Operating = True
        End Select
    End Function

    ''' <summary>
    ''' Finds the index of the specific type of glass in a window
    ''' </summary>
    ''' <param name="Location"> Left, Right, Top, Bottom, and Center</param>
    ''' <returns>If not found, function returns 0</returns>
    Public Function GetGlassNum(ByVal Location As String, ByVal window As Window) As Integer
        ' A result of 0 means "not found" but is also the index of the first pane, so callers
        ' cannot tell the two apart.
        Dim glassNum As Integer = 0
        If window.glass IsNot Nothing Then
            ' The arrays are sized to the pane count; with zero panes they are empty and the Count
            ' > 1 check skips all the work.
            Dim x(window.glass.Count - 1) As Single, y(window.glass.Count - 1) As Single, i As Integer, sOrientation As String

            ' With a single pane, every location resolves to index 0.
            If window.glass.Count > 1 Then
                'Sort
                For i = 0 To window.glass.Count - 1
                    x(i) = window.glass(i).StartX
                    y(i) = window.glass(i).StartY
                Next
                ' X and Y are sorted separately, so x(k) and y(k) are the k-th smallest
                ' coordinates and need not come from the same pane.
                Array.Sort(x)
                Array.Sort(y)

                sOrientation = "Vertical"
                If window.ParentWindowset IsNot Nothing Then
                    ' Any windowset whose name contains one of these words has its panes side by
                    ' side, so "Center Glass" is chosen by X instead of Y.
                    If InStr(window.ParentWindowset.Name, "Slider") > 0 Then sOrientation = "Horizontal"
                    If InStr(window.ParentWindowset.Name, "Glider") > 0 Then sOrientation = "Horizontal"
                    If InStr(window.ParentWindowset.Name, "Patio") > 0 Then sOrientation = "Horizontal"
                    If InStr(window.ParentWindowset.Name, "Door") > 0 Then sOrientation = "Horizontal"
                End If

                For i = 0 To window.glass.Count - 1
                    Select Case Location
                        ' Location must be the full text such as "Left Glass"; any other value
                        ' leaves the result at 0. When several panes share the smallest X, the
                        ' last one wins because the loop does not stop.
                        Case "Left Glass"
                            If window.glass(i).StartX = x(0) Then
                                glassNum = i
                            End If
                        ' For example, with three panes whose StartX values are 30, 0 and 15 on a
                        ' Slider, the sorted X is 0, 15, 30, so "Center Glass" returns index 2 and
                        ' "Left Glass" returns index 1.
                        Case "Center Glass"
                            If sOrientation = "Vertical" Then
                                If window.glass(i).StartY = y(1) Then
                                    glassNum = i
                                End If
                            Else
                                If window.glass(i).StartX = x(1) Then
                                    glassNum = i
                                End If
                            End If
                        ' Only two- and three-pane windows are handled. With any other count the
                        ' result stays 0.
                        Case "Right Glass"
                            If window.glass.Count = 2 Then
                                If window.glass(i).StartX = x(1) Then
                                    glassNum = i
                                End If
                            ElseIf window.glass.Count = 3 Then
                                If window.glass(i).StartX = x(2) Then
                                    glassNum = i
                                End If
                            End If
                        ' "Top Glass" and "Bottom Glass" match a case but set nothing, so they
                        ' always return 0.
                        Case "Top Glass"

                        Case "Bottom Glass"

                    End Select
                Next
            Else
                glassNum = 0
            End If
        End If
        ' Assigning to the function name supplies the return value, since the function has no
        ' Return statement.
        GetGlassNum = glassNum
    End Function
    ''' <summary>
    ''' Returns the name of the first group holding this exact question object, or Nothing when no
    ''' group holds it.
    ''' </summary>
    Private Function GetGroupName(ByVal oQuestion As Question, ByVal window As AWindow) As String
        GetGroupName = Nothing
        Dim oQuestionGroup As QuestionGroup
        For Each oQuestionGroup In window.QuestionGroups
            If oQuestionGroup.Questions(oQuestion.BackendName) IsNot Nothing Then
                ' Is compares object references, so a question with the same backend name in
                ' another group does not match; only the group that actually contains this
                ' instance is returned.
                If oQuestion Is oQuestionGroup.Questions(oQuestion.BackendName) Then
                    GetGroupName = oQuestionGroup.Name
                    Exit Function
                End If
            End If
        Next
    End Function

    Public Sub SetProductType(windowset As AWindowset)
        Dim window As Window
        Dim strType As String = Nothing

        ' Several WSIDs share one product type, for example 1020 and 2020 both give "Double
        ' Slider". An unlisted WSID leaves strType as Nothing.
        Select Case windowset.WSID
            Case 1000
                strType = "Double Hung"
            Case 2010
                strType = "Single Hung"
            Case 1020, 2020
                strType = "Double Slider"
            Case 1030, 1031, 2030, 2031
                strType = "Triple Slider"
            Case 1050, 2050
                strType = "Casement"
            Case 1060, 2060
                strType = "Awning"
            Case 1065, 2065
                strType = "Hopper"
            Case 1070, 2070
                strType = "Picture Window"
            Case 4000, 4200, 4300, 4400, 4410
                strType = "Double Patio Door"
            Case 4001, 4201, 4301
                strType = "Triple Patio Door"
            Case 4002, 4202, 4302
                strType = "Quad Patio Door"
            Case 4100
                strType = "Double Garden Patio Door"
            Case 5000, 5001, 5002, 5010, 5011, 5012, 5020, 5021, 5022
                strType = "Steel Entrance Door"
            Case 5009, 5019, 5029
                strType = "Steel Entrance Sidelite"
        End Select

        ' Len of Nothing is 0, so an unmapped WSID leaves every window's existing product type
        ' unchanged.
        If Len(strType) > 0 Then
            For Each window In windowset.Windows
                ' Windows without a "Unit Type" group or a "Product Type" question are skipped
                ' instead of raising an error.
                If Not IsNothing(window.QuestionGroups("Unit Type")) AndAlso Not IsNothing(window.QuestionGroups("Unit Type").Questions("Product Type")) Then
                    window.QuestionGroups("Unit Type").Questions("Product Type").CurrentStringValue = strType
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Angles are in degrees. Projection is the side opposite the angle, with the opening width as
    ''' the adjacent side. At 45 degrees Tan is 1, so the projection equals the opening width.
    ''' </summary>
    Public Function GetProjectionFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        Return Tan(DegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function

    Public Function GetProjectionFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        ' Treats the frame width as the hypotenuse. At 30 degrees with a frame width of 100, the
        ' projection is 50.
        Return Sin(DegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function

    Public Function GetOpeningWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
        ' Inverse of GetProjectionFromOpeningWidth. At 0 degrees Tan is 0, so the floating-point
        ' division gives Infinity (or NaN when the projection is also 0) instead of raising an
        ' exception.
        Return Projection / Tan(DegreesToRadians(AngleOfDeflection))
    End Function

    Public Function GetOpeningWidthFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        ' With 30 degrees and a frame width of 100 this gives about 86.6. Tan 30 times 86.6 is
        ' about 50, which matches GetProjectionFromFrameWidth for the same inputs.
        Return Cos(DegreesToRadians(AngleOfDeflection)) * FrameWidth 'calculated using opening lengths and the Cosine of the angle   
    End Function

    Public Function GetFrameWidthFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        ' Inverse of GetOpeningWidthFromFrameWidth. As the angle nears 90 degrees Cos nears 0, so
        ' the frame width grows without bound.
        Return OpeningWidth / Cos(DegreesToRadians(AngleOfDeflection))
    End Function

#End Region

End Class
