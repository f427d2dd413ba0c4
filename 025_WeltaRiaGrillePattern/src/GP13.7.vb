' Works out where a grille's daylight opening starts vertically and how tall it is for one glass
' in a window, and drives the question and answer visibility for this grille pattern. GetDOHeight
' picks the glass or daylight-opening geometry from the joinery's division start point, applies
' the joinery offsets, and uses a shape-specific formula unless compensated segments supply
' overall values. GetCutLengthGlass builds a replacement Glass whose daylight opening is the
' cut-length outline returned by DrawSurround. SetStandards and SetVisibility both refresh the
' shared JoineryI field through GetJoineryTypeForPattern before reading its flags, so that call
' has to come first in each. SetVisibility also rewrites descriptions for every glass in the
' window when it runs for the first glass.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.PluginMenuLibrary.Serialization
Imports WeltaRia.PluginMenuLibrary.CachePool

Partial Public Class GP13
    Inherits clsGrillePattern

#Region " Private Global Variables "
#End Region

#Region " User Functions "

    ''' <summary>
    ''' The results come back through the ByRef DOStartY and DOHeight. DOStartY is relative to the
    ''' window until the end, where owindow.StartY is added. Computed segment values then replace
    ''' both outputs when there are any.
    ''' </summary>
    Private Function GetDOHeight(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartY As Single, ByRef DOHeight As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim CompSettings As CompSettings

        Dim SideO As Single 'Holds the value for the offset for a given side.
        Dim IntOffsetVar As Single
        Dim OAHeight As Single
        Dim OAWidth As Single
        Dim DOWidth As Single
        Dim WinRadius As Single
        Dim DOSegments As SegmentList
        Dim KnowDoHeight As Single
        Dim GlassShape As WindowTypes
        Dim GlassFacing As FacingTypes

        GetGlassShape(oGlass, GlassShape, GlassFacing)

        Dim GXValue As Single
        Dim GYValue As Single
        Dim GlassLengths() As CompSegment
        Dim WinSegments() As CompSegment
        Dim Seg As CompSegment
        Dim LineSeg As LineSegment


        ' WinRadius is used only by the RadiusPoint and CircleWithPivot formulas. When neither
        ' dimension exists it stays 0.
        If Not owindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
            WinRadius = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not owindow.Dimensions("Frame Short Side") Is Nothing Then
            WinRadius = owindow.Dimensions("Frame Short Side").Value
        End If
        Dim MaxBottom As Single
        Dim MinLeft As Single
        Dim MaxRight As Single
        Dim MinTop As Single
        Dim HeightAtRadiusOffset As Single
        Dim XA As Single
        Dim YA As Single

        ' XA and YA place the arc centre for the SwingDoor, MansardRadius, EyeBrow and
        ' SideSkylight formulas. Only the X key is tested in each pair, so the matching Y key has
        ' to exist with it.
        If Not owindow.Dimensions("Frame XA") Is Nothing Then
            XA = owindow.Dimensions("Frame XA").Value
            YA = owindow.Dimensions("Frame YA").Value
        ElseIf Not owindow.Dimensions("Frame X-Axis") Is Nothing Then
            XA = owindow.Dimensions("Frame X-Axis").Value
            YA = owindow.Dimensions("Frame Y-Axis").Value
        End If
        Dim PitchAngle As Single

        ' Cos and Tan from System.Math take radians, so this dimension is used as radians. A
        ' missing dimension leaves 0, which makes Cos 1 and Tan 0, so the pitched terms reduce to
        ' the plain offsets.
        If Not owindow.Dimensions("Frame Pitch Angle") Is Nothing Then
            PitchAngle = owindow.Dimensions("Frame Pitch Angle").Value
        End If

        ' GXValue and GYValue are the opening's origin relative to the window origin. Every shape
        ' formula below works in these window-relative coordinates.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            GXValue = oGlass.DOStartX - owindow.StartX
            GYValue = oGlass.DOStartY - owindow.StartY
        Else
            GXValue = oGlass.StartX - owindow.StartX
            GYValue = oGlass.StartY - owindow.StartY
        End If

        ' Width, known height and segment list come from the same source as the origin above, so
        ' the formulas never mix daylight-opening and glass-edge figures.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            DOWidth = oGlass.DOWidth
            KnowDoHeight = oGlass.DOHeight
            DOSegments = oGlass.DOSegments
        Else
            DOWidth = oGlass.Width
            KnowDoHeight = oGlass.Height
            DOSegments = oGlass.GlassSegments
        End If

        ' The width offset acts on the sides and the height offset on head and sill. Both are
        ' negated for CompSettings, while the shape formulas below use them unchanged.
        SideO = JoineryI.LightSpeedWidthOffset
        IntOffsetVar = JoineryI.LightSpeedHeightOffset
        CompSettings.HeadO = -IntOffsetVar
        CompSettings.SideO = -SideO
        CompSettings.SillO = -IntOffsetVar

        ' With no segment list, GlassLengths stays Nothing. The trapezoid branch then uses its
        ' fallback, and the final override of the outputs is skipped.
        If Not IsNothing(DOSegments) Then
            WinSegments = GetCompSegments(DOSegments, oGlass.GlassShape, oGlass.GlassFacing)
            GlassLengths = CalcCompLengths(WinSegments, CompSettings)
        End If


        Select Case GlassShape
            Case WindowTypes.ShapeonShape
                ' Offsets measured square to a pitched edge reach further vertically. With an
                ' offset of 1 and a pitch of 0.5 rad, the first term is 1/0.8776 ≈ 1.14.
                DOStartY = GYValue + (IntOffsetVar / Cos(PitchAngle)) + (SideO * Math.Tan(PitchAngle))
            Case WindowTypes.Trapezoid
                If Not IsNothing(GlassLengths) Then
                    'The trap y and height are fubars in the normal dumbdumbway, manuallying these fixes the situation.
                    MinLeft = 999
                    ' The sentinels give a bounding box only while every segment coordinate stays
                    ' between -999 and 999.
                    MinTop = 999
                    MaxBottom = -999
                    MaxRight = -999

                    For Each Seg In GlassLengths
                        If Not IsNothing(Seg.LineSeg) Then
                            ' Left and top extremes are read from segment start points and right
                            ' and bottom extremes from end points, so the box relies on each
                            ' segment running in that direction.
                            LineSeg = New LineSegment(Seg.StartPoint.X, Seg.StartPoint.Y, Seg.EndPoint.X, Seg.EndPoint.Y)

                            If LineSeg.StartX < MinLeft Then
                                MinLeft = LineSeg.StartX
                            End If

                            If LineSeg.StartY < MinTop Then
                                MinTop = LineSeg.StartY
                            End If

                            If LineSeg.EndX > MaxRight Then
                                MaxRight = LineSeg.EndX
                            End If

                            If LineSeg.EndY > MaxBottom Then
                                MaxBottom = LineSeg.EndY
                            End If
                        End If
                    Next Seg

                    OAWidth = MaxRight - MinLeft
                    OAHeight = MaxBottom - MinTop
                    DOStartY = MinTop
                    ' OAWidth is derived here but not passed back. Only the start Y and the height
                    ' leave this branch.
                    DOHeight = OAHeight
                Else
                    ' Without segments the trapezoid falls back to a rectangle inset: the start
                    ' moves down by the height offset and the height loses it at head and sill.
                    DOStartY = GYValue + IntOffsetVar
                    DOHeight = KnowDoHeight - (2 * (IntOffsetVar))
                End If

            Case Else
                DOStartY = GYValue + IntOffsetVar
        End Select

        Select Case GlassShape

            Case WindowTypes.QuarterRadiusTopLeft 'If oGlass.ShapeType = 2 Then QuarterRadiusTopLeft = 3
                ' Removes the straight sill offset and the pitched head offset. With a height of
                ' 40, offsets of 1 and 0.5 and pitch 0, the result is 40 - 1 - 1 - 0 = 38.
                DOHeight = KnowDoHeight - (IntOffsetVar) - ((IntOffsetVar / Cos(PitchAngle))) - (SideO * Tan(PitchAngle))
            Case WindowTypes.QuarterRadiusTopRight 'If oGlass.ShapeType = 3 Then QuarterRadiusTopRight = 4
                DOHeight = KnowDoHeight - (IntOffsetVar) - ((IntOffsetVar / Cos(PitchAngle)))
            Case WindowTypes.QuarterRadiusRotated 'If oGlass.ShapeType = 4 Then QuarterRadiusRotated = 5
                DOHeight = KnowDoHeight - (IntOffsetVar) - ((IntOffsetVar / Cos(PitchAngle))) - (SideO * Tan(PitchAngle))
            Case WindowTypes.ShapeonShape 'If oGlass.ShapeType = 5 Then ShapeonShape = 9
                ' Both the top and the bottom are pitched here, so both the secant and the tangent
                ' terms count twice. This matches the doubled start-Y shift in the first Select.
                DOHeight = KnowDoHeight - (2 * (IntOffsetVar / Cos(PitchAngle))) - (2 * (SideO * Math.Tan(PitchAngle)))
            Case WindowTypes.SemiCircleBottomCurveup 'If oGlass.ShapeType = 37 Then SemiCircleBottomCurveup = 11
                DOHeight = KnowDoHeight - (IntOffsetVar) - ((IntOffsetVar / Cos(PitchAngle)))

            Case WindowTypes.RadiusPoint 'If oGlass.ShapeType = 7 Then RadiusPoint = 13

                ' The arc centre sits at (WinRadius, WinRadius), measured from the window's right
                ' side for a LeftArch and from its left side otherwise. The distance to the far
                ' top corner, less the offset, is the reduced radius. Pythagoras at the side-inset
                ' x then gives the vertical reach, from which the centre-to-start distance is
                ' subtracted.
                If owindow.Facing = FacingTypes.LeftArch Then
                    HeightAtRadiusOffset = Sqrt((owindow.Width - GXValue - WinRadius) ^ 2 + _
                                                (GYValue - WinRadius) ^ 2) - IntOffsetVar
                    ' If the inset x lies beyond the reduced radius, Sqrt receives a negative
                    ' value and returns NaN.
                    DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - _
                                    ((owindow.Width) - (GXValue + DOWidth) - WinRadius + SideO) ^ 2) - _
                                    ((GYValue - WinRadius) + IntOffsetVar)
                Else
                    HeightAtRadiusOffset = Sqrt((GXValue + DOWidth - WinRadius) ^ 2 + _
                                                (GYValue - WinRadius) ^ 2) - IntOffsetVar
                    DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - _
                                    (GXValue - WinRadius + SideO) ^ 2) - _
                                    ((GYValue - WinRadius) + IntOffsetVar)
                End If
            ' These formulas read DOStartY as set by the first Select, still window-relative. The
            ' addition of owindow.StartY must stay after this Select.
            Case WindowTypes.CircleWithPivot 'If oGlass.ShapeType = 8 Then CircleWithPivot = 15
                If owindow.Facing = FacingTypes.LeftArch Then
                    HeightAtRadiusOffset = owindow.Width - GXValue - SideO - WinRadius

                    ' The height is built from the window height less its width plus WinRadius,
                    ' taken back to DOStartY, plus the arc rise at the side-inset x.
                    DOHeight = owindow.Height - owindow.Width + WinRadius - DOStartY + Sqrt((HeightAtRadiusOffset ^ 2) - _
                           ((owindow.Width - (GXValue + DOWidth) - WinRadius + SideO) ^ 2))
                Else
                    HeightAtRadiusOffset = GXValue + DOWidth - WinRadius - SideO

                    DOHeight = owindow.Height - owindow.Width + WinRadius - DOStartY + Sqrt((HeightAtRadiusOffset ^ 2) - _
                           ((GXValue - WinRadius + SideO) ^ 2))
                End If
            Case WindowTypes.SwingDoor 'If oGlass.ShapeType = 9 Then SwingDoor = 17

                If owindow.Facing = FacingTypes.LeftArch Then
                    ' The centre lies at (-XA, -YA) from the origin, mirrored across the window
                    ' width for a LeftArch. The radius runs to the opening's far bottom corner and
                    ' is reduced by the height offset. The vertical reach at the side-inset x,
                    ' less YA and DOStartY, is the height.
                    HeightAtRadiusOffset = Sqrt(((XA + owindow.Width) - GXValue - DOWidth) ^ 2 + _
                                           ((YA + GYValue + KnowDoHeight) ^ 2)) - IntOffsetVar
                    DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - _
                                    ((XA + owindow.Width) - (GXValue + DOWidth) + SideO) ^ 2) - _
                                    ((YA + DOStartY))
                Else
                    HeightAtRadiusOffset = Sqrt(((XA + GXValue) ^ 2) + ((YA + GYValue + KnowDoHeight) ^ 2)) - IntOffsetVar
                    DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - ((XA + GXValue + SideO) ^ 2)) - ((YA + DOStartY))
                End If
            Case WindowTypes.MansardRadius 'If oGlass.ShapeType = 11 Then MansardRadius = 19
                If owindow.Facing = FacingTypes.LeftArch Then
                    ' This has the same structure as SwingDoor, but the radius is taken to the top
                    ' corner on the near side rather than to the bottom corner.
                    HeightAtRadiusOffset = Sqrt(((XA + owindow.Width) - GXValue) ^ 2 + _
                                           ((YA + GYValue) ^ 2)) - IntOffsetVar
                    DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - _
                                    ((XA + owindow.Width) - (GXValue + DOWidth) + SideO) ^ 2) - _
                                    ((YA + DOStartY))
                Else
                    HeightAtRadiusOffset = Sqrt(((XA + GXValue + DOWidth) ^ 2) + ((YA + GYValue) ^ 2)) - IntOffsetVar
                    DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - ((XA + GXValue + SideO) ^ 2)) - ((YA + DOStartY))
                End If
            ' The "Frame Major Radius" dimension is read without a Nothing check, so elliptical
            ' windows need it. The reduced radius is taken before the offset is removed, and the
            ' offset is removed again at the end.
            Case WindowTypes.Elipse 'If oGlass.ShapeType = 18 Then Elipse = 23
                If owindow.Facing = FacingTypes.LeftArch Then
                    HeightAtRadiusOffset = Sqrt(((owindow.StartX + owindow.Width - GXValue - DOWidth) ^ 2) + _
                                       ((owindow.Dimensions("Frame Major Radius").Value - owindow.Height + GYValue + KnowDoHeight) ^ 2))
                    DOHeight = Sqrt(((HeightAtRadiusOffset - IntOffsetVar) ^ 2) - _
                                    ((owindow.StartX + owindow.Width - GXValue - DOWidth + SideO) ^ 2)) - _
                                    (owindow.Dimensions("Frame Major Radius").Value - owindow.Height) - _
                                    (GYValue - owindow.StartY) - IntOffsetVar
                Else
                    HeightAtRadiusOffset = Sqrt(((GXValue - owindow.StartX) ^ 2) + _
                                                ((owindow.Dimensions("Frame Major Radius").Value - owindow.Height + GYValue + KnowDoHeight) ^ 2))
                    DOHeight = Sqrt(((HeightAtRadiusOffset - IntOffsetVar) ^ 2) - _
                                    ((GXValue - owindow.StartX + SideO) ^ 2)) - _
                                    (owindow.Dimensions("Frame Major Radius").Value - owindow.Height) - _
                                    (GYValue - owindow.StartY) - IntOffsetVar
                End If
            Case WindowTypes.EyeBrow 'If oGlass.ShapeType = 22 Then EyeBrow = 26

                ' The rise is measured at the centre's own horizontal distance XA, so the side
                ' offset plays no part. EyeBrow and SideSkylight use identical formulas.
                HeightAtRadiusOffset = Sqrt(((XA) ^ 2) + _
                                   ((YA + (GYValue + KnowDoHeight)) ^ 2)) - IntOffsetVar
                DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - ((XA) ^ 2)) - (YA) - DOStartY
            Case WindowTypes.SideSkylight 'If oGlass.ShapeType = 23 Then SideSkylight = 27

                HeightAtRadiusOffset = Sqrt(((XA) ^ 2) + _
                                   ((YA + (GYValue + KnowDoHeight)) ^ 2)) - IntOffsetVar
                DOHeight = Sqrt((HeightAtRadiusOffset) ^ 2 - ((XA) ^ 2)) - (YA) - DOStartY

            ' Left empty so that the trapezoid height from the first Select is kept.
            Case WindowTypes.Trapezoid

            Case Else
                ' Covers every rectangular case: the height loses the head and sill offsets.
                DOHeight = KnowDoHeight - (2 * (IntOffsetVar))
        End Select

        ' Converts the start from window-relative to the same absolute frame as owindow.StartY.
        DOStartY = DOStartY + owindow.StartY


        ' With computed segments the caller receives the overall start Y and height kept on the
        ' first one. When DOSegments is Nothing or yields no segments, the shape branches stand.
        If Not IsNothing(GlassLengths) AndAlso GlassLengths.Length > 0 Then
            DOStartY = GlassLengths(0).OAStartY
            DOHeight = GlassLengths(0).OAHeight
        End If

    End Function

    ''' <summary>
    ''' Rounds to the nearest multiple of RoundTolerance. With 7.3 and 0.5, 7.3/0.5 = 14.6 rounds to
    ''' 15, giving 7.5. Math.Round sends exact midpoints to the even integer, so 7.25 becomes 14.5,
    ''' then 14, giving 7.0.
    ''' </summary>
    Public Function RoundNearest(ByVal Number As Single, ByVal RoundTolerance As Single) As Single
        RoundNearest = RoundTolerance * CSng(Math.Round(Number / RoundTolerance))

    End Function


    ''' <summary>
    ''' Works only for cut-length drawing with a positive bar thickness. Otherwise GBStructure is
    ''' left untouched.
    ''' </summary>
    Public Sub GetCutLengthGlass(ByVal oGlass As Glass, ByRef GBStructure As baseGrilleStructure)

        Dim CutLengthSegList As New SegmentList
        Dim TopCopingOffset As Single
        Dim LeftCopingOffset As Single
        Dim BottomCopingOffset As Single
        Dim SurroundTop As Single
        Dim SurroundLeft As Single
        Dim SurroundBottom As Single

        If GBStructure.DrawToCutLength Then
            If GBStructure.BarThickness > 0 Then
                CutLengthSegList = New SegmentList
                ' The bar list is cleared before drawing, so it ends up empty when there are no
                ' segments to draw around.
                GBStructure.GBList = New GrilleBarList
                BottomCopingOffset = GBStructure.CopingOffsetSill
                LeftCopingOffset = GBStructure.CopingOffsetSide
                TopCopingOffset = GBStructure.CopingOffsetHead

                Dim DOSegments As SegmentList

                ' A Glass coping start point takes the glass-edge outline. Every other value takes
                ' the daylight-opening outline.
                Select Case GBStructure.CopingStartPoint
                    Case DivisionStartPointEnum.Glass
                        DOSegments = oGlass.GlassSegments
                    Case Else
                        DOSegments = oGlass.DOSegments
                End Select

                If GBStructure.SurroundSettings.HasSurround Then
                    'Setting Coping Offsets to DLO for open top
                    BottomCopingOffset = GBStructure.SurroundSettings.SurroundSillOffsetfromDLO
                    LeftCopingOffset = GBStructure.SurroundSettings.SurroundSideOffsetfromDLO
                    TopCopingOffset = GBStructure.SurroundSettings.SurroundHeadOffsetfromDLO
                    SurroundBottom = GBStructure.SurroundSettings.SurroundSillWidth
                    SurroundLeft = GBStructure.SurroundSettings.SurroundSideWidth
                    SurroundTop = GBStructure.SurroundSettings.SurroundHeadWidth
                End If

                If Not IsNothing(DOSegments) AndAlso DOSegments.Count > 0 Then
                    ' DrawSurround is the only call that gets CutLengthSegList, so the list can be
                    ' non-empty below only if DrawSurround has added segments to it.
                    GBStructure.GBList = DrawSurround(DOSegments, oGlass.GlassShape, BottomCopingOffset, LeftCopingOffset, TopCopingOffset, SurroundBottom, SurroundLeft, SurroundTop, CutLengthSegList)

                End If

                If CutLengthSegList.Count > 0 Then
                    ' The new Glass copies the outer geometry of oGlass. Its daylight-opening
                    ' start, size and segments come from the cut-length outline, so later code
                    ' reading GBStructure.Glass treats that outline as the opening.
                    GBStructure.Glass = New Glass
                    GetOAValues(CutLengthSegList, GBStructure.Glass.DOStartX, GBStructure.Glass.DOStartY, GBStructure.Glass.DOWidth, GBStructure.Glass.DOHeight)
                    GBStructure.Glass.GlassFacing = oGlass.GlassFacing
                    GBStructure.Glass.GlassSegments = oGlass.GlassSegments
                    GBStructure.Glass.GlassShape = oGlass.GlassShape
                    GBStructure.Glass.Height = oGlass.Height
                    GBStructure.Glass.StartX = oGlass.StartX
                    GBStructure.Glass.StartY = oGlass.StartY
                    GBStructure.Glass.Width = oGlass.Width
                    GBStructure.Glass.DOSegments = CutLengthSegList
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest count of pieces, each at least MinLength, that fit in DOLength with a
    ''' bar between each pair. The division is converted to Integer by rounding to the nearest
    ''' value, and the check below takes off one piece when rounding went up.
    ''' </summary>
    Private Function GetMaxNum(ByVal DOLength As Single, ByVal MinLength As Single) As Integer
        Dim BarThickness As Single
        BarThickness = Grilleapp.BarThickness
        Dim NumBars As Integer
        ' For example, with DOLength 34, bar 1 and minimum 5: 35/6 ≈ 5.83 rounds to 6. Then (34 -
        ' 5)/6 ≈ 4.83 is below 5, so 5 is returned. With DOLength 30: 31/6 ≈ 5.17 gives 5, and
        ' 26/5 = 5.2 keeps 5.
        NumBars = ((DOLength + BarThickness) / (MinLength + BarThickness))
        ' If the rounding gives 0, the Single division yields infinity or NaN, the comparison is
        ' false, and 0 is returned.
        If (DOLength - (BarThickness * (NumBars - 1))) / NumBars < MinLength Then
            NumBars = NumBars - 1
        End If
        GetMaxNum = NumBars
    End Function

    Private Sub SetStandards(ByVal oGlass As Glass)
        ' note there is some extra checking done here since the sub may
        ' be called from code to validate answers. Otherwise we would
        ' have to call it after it is determined that it is ok to 
        ' modify info. This way the sub handles the checking
        JoineryI = GetJoineryTypeForPattern(oGlass)
        ' JoineryI is the shared field that SetVisibility also reads, so calling this refreshes it
        ' for both.
        Dim GlassFacing As FacingTypes
        Dim GlassShape As WindowTypes

        GetGlassShape(oGlass, GlassShape, GlassFacing)


        Dim GothicWide As Integer
        Dim GothicHigh As Integer
        Dim Answer As Answer
        Dim IsGothicStyle As Boolean = False

        Dim IsJambGrille As Boolean = False

        Dim TargetWidth As Single = window.Width
        Dim TargetHeight As Single
        TargetHeight = window.Height

        ' Square glass counts as gothic only when its division type is Typical or Aligned,
        ' compared without regard to case. Other shapes ask SetGothicStandards.
        Select Case GlassShape
            Case WindowTypes.Square
                IsJambGrille = True
                If UCase(oGlass.Questions("Grille Division Type").CurrentStringValue) = UCase("Typical") _
                           Or UCase(oGlass.Questions("Grille Division Type").CurrentStringValue) = UCase("Aligned") Then
                    IsGothicStyle = True
                Else
                    IsGothicStyle = False
                End If
            Case Else
                ' GothicWide and GothicHigh start at 0 and are read after this call, so a count
                ' takes effect only if SetGothicStandards sets it above zero.
                IsGothicStyle = SetGothicStandards(oGlass, GothicWide, GothicHigh)
                If IsGothicStyle Then
                    ' The answer is reset to No first, so it becomes Yes only when both counts are
                    ' positive.
                    oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("No")
                    If GothicWide > 0 And GothicHigh > 0 Then
                        oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("Yes")
                    End If
                    If GothicWide > 0 Then
                        oGlass.Questions("Number Wide").CurrentAnswer = _
                        oGlass.Questions("Number Wide").Answers(GothicWide)
                    End If

                    If GothicHigh > 0 Then
                        ' When the joinery unlocks the lower pattern, the user's own Number High
                        ' is kept.
                        If Not JoineryI.UnlockLowerPattern Then
                            oGlass.Questions("Number High").CurrentAnswer = _
                                    oGlass.Questions("Number High").Answers(GothicHigh)
                        End If
                    End If
                Else
                    ' For non-gothic shapes, Typical is hidden and any selection of it moves to
                    ' Custom.
                    With oGlass.Questions("Grille Division Type")
                        Answer = .Answers("Typical")
                        Answer.Visible = False
                        If .CurrentAnswer Is Answer Then
                            .CurrentAnswer = .Answers("Custom")
                        End If
                    End With
                End If
        End Select


    End Sub

    Private Sub SetVisibility(ByVal oglass As Glass)
        ' This sub will set the visibility of Questions and Answers according
        ' to what type of casing they have chosen
        ' On initialization of the casing, the ShapeType is 0, so this case does nothing
        Dim GlassFacing As FacingTypes
        Dim GlassShape As WindowTypes
        Dim CompGlass As Glass
        Dim i As Integer
        Dim Answer As Answer
        Dim GlassDescription As String
        Dim Question As Question
        Dim BOGlassInclusion As Boolean

        GetGlassShape(oglass, GlassShape, GlassFacing)

        Dim InclusionValid As Boolean
        ' RadiusPoint and CircleWithPivot fall into empty cases, so InclusionValid keeps its
        ' default of False for them.
        Select Case GlassShape
            Case WindowTypes.Square
                InclusionValid = True
            Case WindowTypes.DoorFreeFormTrapezoid
                InclusionValid = True
            Case WindowTypes.DoorFreeFormRadiusTrapezoid
                InclusionValid = True
            Case WindowTypes.EyeBrow
                InclusionValid = True
            Case WindowTypes.SideSkylight
                InclusionValid = True
            Case WindowTypes.Cathedral
                InclusionValid = True
            Case WindowTypes.Radius
                InclusionValid = True
            Case WindowTypes.RadiusPoint
            Case WindowTypes.CircleWithPivot
            Case WindowTypes.SwingDoor
                InclusionValid = True
            Case WindowTypes.MansardRadius
                InclusionValid = True
            Case Else
                InclusionValid = False
        End Select

        If Not InclusionValid Then
            'We want to make sure that there are no grille patterns applied for glass shapes that shouldn't have a pattern
            With oglass.Questions("Grille Division Type")
                Answer = .Answers("None")
                Answer.Visible = True
                .CurrentAnswer = Answer
                .Locked = True
            End With
        End If

        If InclusionValid Then
            'This sub is a little different from the other get visible subs because some answers are visible for every glass
            '(even if its shapetype=0), such as the door pattern
            JoineryI = GetJoineryTypeForPattern(oglass)
            i = 1
            ' Descriptions for every glass are rebuilt only when oglass is at the same start point
            ' as glass(0). The first glass is always included, and the rest only when their
            ' description is non-empty.
            If (oglass.StartX = glass(0).StartX) And (oglass.StartY = glass(0).StartY) Then
                BOGlassInclusion = False
                For Each CompGlass In glass
                    GlassDescription = GetGlassDescription(CompGlass, window.glass, window, JoineryI)
                    If (Len(GlassDescription) > 0) Or (i = 1) Then BOGlassInclusion = True
                    SetGlassQuestionDescriptions(CompGlass, GlassDescription, BOGlassInclusion)
                    ' The inclusion flag and description are reset on each pass so nothing carries
                    ' over to the next glass.
                    BOGlassInclusion = False
                    GlassDescription = Nothing
                    i = i + 1
                Next
            End If

            oglass.Questions("Grille Division Type").Visible = True
            ' Window types outside this list turn off CustomSpecifyValid on the JoineryI fetched
            ' above, which hides Custom Specify just below.
            Select Case window.WindowType
                Case WindowTypes.Square 'square door
                Case WindowTypes.DoorFreeFormTrapezoid
                Case WindowTypes.DoorFreeFormRadiusTrapezoid
                Case WindowTypes.Cathedral
                Case WindowTypes.EyeBrow
                Case WindowTypes.SideSkylight
                Case WindowTypes.Radius
                Case Else
                    JoineryI.CustomSpecifyValid = False
            End Select

            If JoineryI.CustomSpecifyValid Then
                oglass.Questions("Grille Division Type").Answers("Custom Specify").Visible = True
            Else
                oglass.Questions("Grille Division Type").Answers("Custom Specify").Visible = False
            End If
            ' Any current answer whose backend name contains Typical locks every other question,
            ' and any other answer unlocks them. The Number High unlock further down runs after
            ' this and overrides the lock.
            If InStr(oglass.Questions("Grille Division Type").CurrentAnswer.BackendName, "Typical") > 0 Then

                For Each Question In oglass.Questions
                    If UCase(Question.BackendName) <> UCase("Grille Division Type") Then
                        Question.Locked = True
                    End If
                Next
            Else
                For Each Question In oglass.Questions
                    If UCase(Question.BackendName) <> UCase("Grille Division Type") Then
                        Question.Locked = False
                    End If
                Next
            End If

            ' The remaining visibility rules apply only when a grille is chosen. For None, the
            ' Else branch hides everything but the division type.
            If UCase(oglass.Questions("Grille Division Type").CurrentStringValue) <> "NONE" Then
                Select Case GlassShape
                    Case WindowTypes.Cathedral, WindowTypes.SwingDoor, WindowTypes.SolarBar, WindowTypes.SideSkylight
                        oglass.Questions("Lower Rectangle Pattern").Visible = True
                        ' When Yes/No is not offered but a phantom springline bar is valid, the
                        ' question stays visible with only No hidden. Otherwise the whole question
                        ' is hidden.
                        If JoineryI.LowerRectangleYes_NoValid = False Then
                            If JoineryI.PhantomSpringlineBarValid Then
                                oglass.Questions("Lower Rectangle Pattern").Answers("No").Visible = False
                            Else
                                oglass.Questions("Lower Rectangle Pattern").Visible = False
                            End If
                        End If
                    Case WindowTypes.DoorFreeFormRadiusTrapezoid
                        If JoineryI.LowerRectangleYes_NoValid = True Or JoineryI.PhantomSpringlineBarValid = True Then
                            oglass.Questions("Lower Rectangle Pattern").Visible = True
                        End If
                        If JoineryI.LowerRectangleYes_NoValid = False Then
                            If JoineryI.PhantomSpringlineBarValid Then
                                oglass.Questions("Lower Rectangle Pattern").Answers("No").Visible = False
                            Else
                                oglass.Questions("Lower Rectangle Pattern").Visible = False
                            End If
                        End If
                    Case Else
                        oglass.Questions("Lower Rectangle Pattern").Visible = False
                        ' Shapes without a lower rectangle are forced to No, so the checks on its
                        ' answer further down read No.
                        oglass.Questions("Lower Rectangle Pattern").CurrentAnswer = _
                                  oglass.Questions("Lower Rectangle Pattern").Answers("No")
                End Select

                Select Case GlassShape
                    'This Select case sets the upper and lower rectangle visibilities
                    Case WindowTypes.DoorFreeFormTrapezoid, WindowTypes.Radius, WindowTypes.EyeBrow
                        oglass.Questions("Number Wide").Visible = True
                        oglass.Questions("Number High").Visible = False
                    Case WindowTypes.DoorFreeFormRadiusTrapezoid, WindowTypes.CircleWithPivot, WindowTypes.SwingDoor, WindowTypes.SideSkylight
                        'We have to check the lower rectangle pattern visibility here, because it is visible by default and
                        'We want it to default to visible, but we do not want to "set" the lower rectangle pattern to the
                        'value of "yes"
                        If UCase(oglass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("No") Then
                            oglass.Questions("Number High").Visible = False
                            oglass.Questions("Number Wide").Visible = True
                        Else
                            oglass.Questions("Number High").Visible = True
                            oglass.Questions("Number Wide").Visible = True
                        End If
                    Case WindowTypes.Square
                        ' Square glass always has its lower rectangle. The question is forced to
                        ' Yes and hidden, and both counts are shown.
                        oglass.Questions("Lower Rectangle Pattern").Visible = False
                        oglass.Questions("Lower Rectangle Pattern").CurrentAnswer = _
                                  oglass.Questions("Lower Rectangle Pattern").Answers("Yes")
                        oglass.Questions("Number High").Visible = True
                        oglass.Questions("Number Wide").Visible = True
                    Case WindowTypes.Cathedral, WindowTypes.SolarBar
                        'We have to check the lower rectangle pattern visibility here, because it is visible by default and
                        'We want it to default to visible, but we do not want to "set" the lower rectangle pattern to the
                        'value of "yes"
                        If UCase(oglass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("No") Then
                            oglass.Questions("Number High").Visible = False
                            oglass.Questions("Number Wide").Visible = True
                        Else
                            oglass.Questions("Number High").Visible = True
                            oglass.Questions("Number Wide").Visible = True
                        End If
                End Select

                If Not oglass.Questions("Rectangle Shape Type") Is Nothing Then
                    ' This test reads oglass.GlassShape directly rather than the shape from
                    ' GetGlassShape, so a Rectangle glass in a Square window qualifies too.
                    If oglass.GlassShape = WindowTypes.Square Or (oglass.GlassShape = WindowTypes.Rectangle And window.WindowType = WindowTypes.Square) Then
                        If JoineryI.RectangleAppliedAsSunburst = False Then
                            oglass.Questions("Rectangle Shape Type").Visible = False
                            oglass.Questions("Rectangle Shape Type").CurrentAnswer = oglass.Questions("Rectangle Shape Type").Answers("Rectangle")
                        Else
                            ' All answers are hidden, then only the permitted ones are shown
                            ' again. The question stays visible only if more than one answer
                            ' remains to choose from.
                            oglass.Questions("Rectangle Shape Type").Answers.HideAllAnswers()
                            ' if there is only one glass, we need to hide rectangle. otherwise turn it on
                            If window.glass.Count() <> 1 Then
                                oglass.Questions("Rectangle Shape Type").Answers("Rectangle").Visible = True
                            End If

                            oglass.Questions("Rectangle Shape Type").Answers("Symmetrical").Visible = True

                            If oglass.Questions("Rectangle Shape Type").VisibleAnswerCount() > 1 Then
                                oglass.Questions("Rectangle Shape Type").Visible = True
                            Else
                                oglass.Questions("Rectangle Shape Type").Visible = False
                            End If
                            ValidateCurrentAnswer(oglass.Questions("Rectangle Shape Type"))
                        End If 'End of If JoineryI.RectangleAppliedAsSunburst = False Then
                    Else
                        oglass.Questions("Rectangle Shape Type").Visible = False
                    End If 'End of If oglass.GlassShape = WindowTypes.Square Or (oglass.GlassShape = WindowTypes.Rectangle And window.WindowType = WindowTypes.Square) Then
                End If 'End of If Not oglass.Questions("Rectangle Shape Type") Is Nothing Then

                If Not oglass.Questions("Additional Rectangle Options") Is Nothing Then
                    oglass.Questions("Additional Rectangle Options").Visible = False
                    'This should all be handled by the Rectangle Shape Type
                    If (oglass.GlassShape = WindowTypes.Square Or (oglass.GlassShape = WindowTypes.Rectangle And window.WindowType = WindowTypes.Square)) AndAlso GlassShape <> WindowTypes.Square Then
                        oglass.Questions("Additional Rectangle Options").Visible = True
                    End If
                End If

                ' Number High is unlocked only when the lower rectangle is set to Yes, is visible,
                ' and the joinery allows it.
                If UCase(oglass.Questions("Lower Rectangle Pattern").CurrentStringValue) = UCase("yes") And oglass.Questions("Lower Rectangle Pattern").Visible AndAlso JoineryI.UnlockLowerPattern Then
                    oglass.Questions("Number High").Locked = False
                End If

                ' Radius bars, spokes and hub type never apply to this pattern, so they are always
                ' hidden.
                oglass.Questions("Number of Radius Bars").Visible = False
                oglass.Questions("Number of Spokes").Visible = False
                With oglass.Questions("Hub Type")
                    .Visible = False
                End With

            Else
                For Each Question In oglass.Questions  'The reason this has to be after the first if 'Select Case wind
                    'is because the shape type is sometimes selected before any other data is set.
                    'The If Case stops the sub
                    If Question.BackendName <> "Grille Division Type" Then
                        Question.Visible = False
                    End If
                Next

            End If

            ' A hidden Number Wide is reset to the answer at index 1.
            If oglass.Questions("Number Wide").Visible = False Then
                oglass.Questions("Number Wide").CurrentAnswer = oglass.Questions("Number Wide").Answers(1)
            End If
            ' Number High is fetched and checked for Nothing before use, unlike the Number Wide
            ' question above.
            Question = oglass.Questions("Number High")
            If Not IsNothing(Question) Then
                If Not oglass.Questions("Number High").Visible Then
                    'If this question is not visible, we want to reset the number hi answers visibility to true
                    'but we want the current answer to be set to no.
                    oglass.Questions("Number High").Answers(0).Visible = True
                    oglass.Questions("Number High").CurrentAnswer = oglass.Questions("Number High").Answers(0)
                End If
                ValidateCurrentAnswer(Question)
            End If

        End If

        ' The shared visibility helpers run after this method's own rules, and each question's
        ' answer is validated last, so validation sees the final visibility.
        SetSpecifyVisibility(oglass)
        SetAnswerVisibility(oglass)
        SetBringThroughVisibility(oglass)
        For Each Question In oglass.Questions
            ValidateCurrentAnswer(Question)
        Next

        ' Questions here is not oglass.Questions. Every question in it is hidden once the glass's
        ' own questions have been settled.
        For Each Question In Questions
            Question.Visible = False
        Next

    End Sub

#End Region

End Class
