Option Strict Off
Option Explicit On

Imports ZALDETIA.Language
Imports System
Imports System.Math
Partial Public Class GP12
    Inherits clsGrillePattern

#Region "Specify Visibility"
    ''' <summary>
    ''' Hides and unlocks every Vertical and Horizontal Specify question. It then shows one fewer
    ''' than the division count and, for symmetric shapes, locks the right-hand half of the vertical
    ''' entries.
    ''' </summary>
    Private Sub SetSpecifyVisibility(ByVal oGlass As Glass)

        Dim RecSpec As String = Nothing

        Dim fBarnowdth As Single

        Dim lCount As Integer
        Dim olist As New GrilleBarList
        Dim oQuestion As Question
        Dim ivR As Integer
        Dim ivC As Integer
        Dim Sspec As String
        Dim iNH As Integer
        Dim iNV As Integer
        Dim fSpokeNum As Single
        Dim fRadNum As Single

        fBarnowdth = Grilleapp.BarThickness

        Dim SpecWinType As WindowTypes
        ' Standard glass takes its shape from the window.
        If oGlass.GlassShape = WindowTypes.Standard Then
            SpecWinType = window.WindowType
        Else
            SpecWinType = oGlass.GlassShape
        End If

        'Check the Glass Shape for the vertical type specify
        GetCSNumDOs(oGlass, ivR, ivC, JoineryI)
        ' With two divisions high, a DomedSquareRectangle is treated as a Rectangle. Rectangle is
        ' not in the shape list below, so no vertical entries get locked.
        If ivR = 2 Then
            If SpecWinType = WindowTypes.DomedSquareRectangle Then
                SpecWinType = WindowTypes.Rectangle
            End If
        End If

        'Set all specify questions to invisible

        lCount = 1
        'Setting Vertical verndogs
        While Not oGlass.Questions("Vertical Specify " & lCount) Is Nothing

            ' Numbering must run from 1 without gaps, because the loop stops at the first missing
            ' question. Unlocking here clears locks set by an earlier call.
            oGlass.Questions("Vertical Specify " & lCount).Visible = False
            'When making specifys visible, unlock them and then relock it they shouldn't be visible.
            oGlass.Questions("Vertical Specify " & lCount).Locked = False
            lCount = lCount + 1
        End While

        lCount = 1
        'Setting Horizontal verndogs
        While Not oGlass.Questions("Horizontal Specify " & lCount) Is Nothing

            oGlass.Questions("Horizontal Specify " & lCount).Visible = False
            'When making specifys visible, unlock them and then relock it they shouldn't be visible.
            oGlass.Questions("Horizontal Specify " & lCount).Locked = False
            lCount = lCount + 1
        End While

        ' If either question is missing, the access throws and the radius bar count falls back to
        ' 1.
        Try
            fSpokeNum = oGlass.Questions("Number of spokes").CurrentFloatValue
            fRadNum = oGlass.Questions("Number of Radius Bars").CurrentFloatValue
        Catch
            fRadNum = 1
        End Try
        If Not oGlass.Questions("Custom Specify Type") Is Nothing Then

            ' Custom Specify Type is shown only when the division type contains Specify, but its
            ' answer is read either way.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                oGlass.Questions("Custom Specify Type").Visible = True
            Else
                oGlass.Questions("Custom Specify Type").Visible = False
            End If
            Sspec = oGlass.Questions("Custom Specify Type").CurrentStringValue
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                Sspec = oGlass.Questions("Custom Specify Type").CurrentStringValue
                RecSpec = Sspec
            End If
            oQuestion = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(oQuestion) Then
                oQuestion.Visible = False
                ' Lower Rectangle Specify Type is only offered when there is a rectangular part
                ' and the main type is Hub(s) Width or Outside to Outside.
                If GetRectNumHigh(oGlass, JoineryI) > 0 Then
                    Select Case Sspec
                        Case "Hub(s) Width", "Outside to Outside"
                            oQuestion.Visible = True
                    End Select
                End If
            End If

            oQuestion = oGlass.Questions("Lower Rectangle Specify Type")
            ' A shown lower rectangle type overrides RecSpec, so the direction choice below
            ' follows it.
            If Not IsNothing(oQuestion) AndAlso oQuestion.Visible Then
                RecSpec = oQuestion.CurrentAnswer.StringValue
            End If

            If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
                If oGlass.Questions("Custom Specify Type").Visible Then

                    Select Case RecSpec
                        Case "Daylight Opening", "CL Coordinates from OS Unit", "CL Coordinates from OS Unit (Continuous)", "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Glass (Continuous)"
                            oGlass.Questions("Custom Specify Direction").Answers.ShowAllAnswers()

                            ' Joinery can fix the direction. The question is then hidden and
                            ' forced to the only allowed answer.
                            Select Case JoineryI.CustomSpecifyDirectionApplicable
                                Case CustomSpecifyDirections.LeftToRight_BottomToTop_Only
                                    oGlass.Questions("Custom Specify Direction").Visible = False
                                    oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                                Case CustomSpecifyDirections.LeftToRight_TopToBottom_Only
                                    oGlass.Questions("Custom Specify Direction").Visible = False
                                    oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                                Case Else
                                    oGlass.Questions("Custom Specify Direction").Visible = True
                            End Select

                        Case "Daylight Opening (Left to Right, Top to Bottom)"
                            oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom").Visible = True
                            ' This type always enters top to bottom, so the answer is forced and
                            ' the question hidden.
                            oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                            oGlass.Questions("Custom Specify Direction").Visible = False

                        Case Else

                            ' All other types are fixed to bottom to top.
                            oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                            oGlass.Questions("Custom Specify Direction").Visible = False

                    End Select

                Else

                    oGlass.Questions("Custom Specify Direction").Visible = False

                End If

                ' Flanker Spoke Angle
                If Not IsNothing(oGlass.Questions("Flanker Spoke Angle")) Then

                    oGlass.Questions("Flanker Spoke Angle").Visible = False

                    If oGlass.Questions("Custom Specify Type").Visible Then
                        If JoineryI.SpecifySpokeAngle Then
                            oGlass.Questions("Flanker Spoke Angle").Visible = True
                        End If
                    End If

                End If

            End If

            'Check the Glass shape for the vertical type specify
            iNV = 0
            iNH = 0 'setting the var to 0 before the value is assigned
            GetCSNumVis(oGlass, iNH, iNV, JoineryI, True)

            'setting visibility for horizontal specify
            For lCount = 1 To (iNH - 1)
                ' iNH drives the Vertical Specify questions and iNV the Horizontal ones. N
                ' divisions need N - 1 bars, so an iNH of 4 shows Vertical Specify 1 to 3.
                If Not oGlass.Questions("Vertical Specify " & lCount) Is Nothing Then
                    oGlass.Questions("Vertical Specify " & lCount).Visible = True
                End If
            Next

            'setting visibility for vertival vert. specify
            For lCount = 1 To (iNV - 1)
                If Not oGlass.Questions("Horizontal Specify " & lCount) Is Nothing Then
                    oGlass.Questions("Horizontal Specify " & lCount).Visible = True
                End If
            Next

            Select Case Sspec
                Case "Hub(s) Width"

                Case "Outside to Outside"

                Case Else
                    ' Hub(s) Width and Outside to Outside leave every entry editable. For other
                    ' types on these symmetric shapes, only the left half is entered and the rest
                    ' is locked.
                    Select Case SpecWinType
                        Case WindowTypes.Circle, WindowTypes.DomedCircleEllipse, WindowTypes.DomedSquareRectangle, WindowTypes.FixedArch, WindowTypes.Octagon, WindowTypes.OctagonArch, WindowTypes.SemiCircle, WindowTypes.SemiEllipse, WindowTypes.TrapezoidArch, WindowTypes.TriangleArch
                            For lCount = 1 To (iNH - 1)
                                Select Case Sspec
                                    Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                                        ' Tests whether iNH is even. For the two baseline types,
                                        ' an iNH of 4 leaves only entry 1 editable and an iNH of 5
                                        ' leaves 1 and 2. For other types, an iNH of 4 locks only
                                        ' entry 3.
                                        If iNH / 2 = CInt(iNH / 2) Then
                                            If lCount > (iNH / 2 - 1) Then
                                                oGlass.Questions("Vertical Specify " & lCount).Locked = True
                                            End If
                                        Else
                                            If lCount > (iNH / 2) Then
                                                oGlass.Questions("Vertical Specify " & lCount).Locked = True
                                            End If
                                        End If
                                    Case Else
                                        If lCount > iNH / 2 Then
                                            oGlass.Questions("Vertical Specify " & lCount).Locked = True
                                        End If
                                End Select
                            Next
                    End Select
            End Select
        End If

    End Sub

#End Region

#Region "Get Specify Coordinates"
    ''' <summary>
    ''' Turns the Specify answers into bar centerlines: X from the vertical entries, Y from the
    ''' horizontal entries. Either array comes back as Nothing when no bar on that axis was changed,
    ''' and both come back sorted.
    ''' </summary>
    Private Sub GetSpecifyCoordinates(ByVal oGlass As Glass, ByRef BarXCoords As Double(), ByRef BarYCoords As Double())

        ' @SPEC:

        ' Grille Bar Coordinates (for Custom Specify-by-position of Grilles)
        ' Coordinate System Notes:
        '-------------------------
        '   *   The Grille Bar Coords should be in the same coord. System as Cove Bar coords.
        '       The Cove Bar coords are always measured from Edge of DO (overall size)
        '       to "center of bar". The Edge of Joinery goes by the damn name of "true size"
        '       (God knows why). Therefore, all Specify coordinates will be relative to
        '       edge of Joinery.
        '
        '   *   A note on Coords for Flankers: Even though Flankers have a Y-origin of 0
        '       (like Tops and Bottoms) they will NOT be lined to bottom of main sash.
        '       This is because they are "really the same window" as the Main Sash (because they
        '       have an Overall Size, just as a Tops / Bottom does, and Cove Mold is based on
        '       Overall Size of Window).

        'All specify coordinates are offset by the overall size.  This becomes tricky with
        'crossbar windows where the main sash height is not necessarily the overall height.
        'Therefore, we have to be very slick with the crossbar coordinates in this part of the code.

        'Verndogs are relative to Overall Height/Width

        '*** NOTE:
        '   This code sets up extra coords for Tops and Bottoms to make the
        '   SpecBasedSplitPatterns sub handle the specify os coords for the tops
        '   and bottoms.
        '   However the Tops and Bottpm SpecifyOSCoord arrays are NOT REUSED for

        '   the creation of bars in Tops and bottoms. So we do not have to worry
        '   about these additional bars.

        Dim fDoWidth As Single
        Dim fDoHeight As Single
        Dim fDoLeft As Single
        Dim fDoTop As Single
        Dim sCoordSys As String
        Dim lGridNumHighVis As Integer
        Dim lGridNumWideVis As Integer
        Dim lGridNumWide As Integer
        Dim lGridNumHigh As Integer

        GetDOWidth(oGlass, window, fDoLeft, fDoWidth, JoineryI)
        GetDOHeight(oGlass, window, fDoTop, fDoHeight, JoineryI)
        GetCSNumVis(oGlass, lGridNumHighVis, lGridNumWideVis, JoineryI, False)

        'TESTING (Special)
        Dim iNumSpokes As Integer
        Dim iNumRadBars As Single
        'Check for nothing and set default to 1
        Try
            iNumSpokes = oGlass.Questions("Number of spokes").CurrentFloatValue
            iNumRadBars = oGlass.Questions("Number of Radius Bars").CurrentFloatValue

        Catch
            iNumRadBars = 1
        End Try
        GetCSNumDOs(oGlass, lGridNumHigh, lGridNumWide, JoineryI)

        ' Upper bounds are count minus 2, which gives one bar fewer than divisions. X is sized
        ' from the High count and Y from the Wide count. Wide is raised to 2 so BarYCoords always
        ' has one slot. A High count of 1 leaves BarXCoords empty, which the UBound checks skip.
        If lGridNumWide < 2 Then
            lGridNumWide = 2 'Impossible
        End If

        'setting up size of array
        ReDim BarXCoords(lGridNumHigh - 2)
        ReDim BarYCoords(lGridNumWide - 2)

        Dim i As Integer
        Dim bBarsShift As Boolean
        Dim oQuestion As Question
        Dim fThick As Single
        Dim CSDir As String 'Left to right etc.
        Dim Sspec As String
        Dim RecSpec As String
        Dim FlankShift As Single

        fThick = Grilleapp.BarThickness

        Sspec = oGlass.Questions("Custom Specify Type").CurrentStringValue
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            Sspec = oGlass.Questions("Custom Specify Type").CurrentStringValue
            ' sCoordSys and RecSpec stay Nothing unless the division type contains Specify. In
            ' that case no coordinate branch below matches, and the arrays keep zero entries.
            sCoordSys = Sspec
            RecSpec = Sspec

            ' A shown lower rectangle type replaces RecSpec only. sCoordSys keeps the main type
            ' for the X coordinates.
            oQuestion = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(oQuestion) Then
                If oQuestion.Visible Then
                    RecSpec = oQuestion.CurrentAnswer.StringValue
                End If
            End If
        End If

        If Not IsNothing(oGlass.Questions("Custom Specify Direction")) Then
            CSDir = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else
            ' Without a direction question, bottom to top is assumed, except for the Daylight
            ' Opening top-to-bottom type.
            CSDir = "Left to Right, Bottom to Top"
            If Sspec = "Daylight Opening (Left to Right, Top to Bottom)" Then
                CSDir = "Left to Right, Top to Bottom"
            End If
        End If

        If BarYCoords Is Nothing = False Then
            If UBound(BarYCoords) >= 0 Then
                bBarsShift = False
                For i = 0 To lGridNumWideVis
                    If UCase(oGlass.Questions("Horizontal Changed " & (i + 1)).CurrentStringValue) = "TRUE" Then
                        bBarsShift = True
                    End If
                Next i
                ' With no Horizontal Changed flag set, the Y array is dropped to Nothing, so
                ' callers must handle a missing array. The TESTING joinery flag keeps it anyway.
                If bBarsShift = False And Not JoineryI.TESTINGCustomSpecify Then
                    BarYCoords = Nothing 'Abort y-coords
                Else
                    Select Case RecSpec
                        Case "CL Coordinates from OS Unit" 'Specify was from OS unit, subtract glass top
                            'from each coord to make them relative to OS glass
                            For i = 0 To UBound(BarYCoords)
                                ' Entries are offsets from the unit origin, so window.StartY is
                                ' added to make them absolute.
                                BarYCoords(i) = oGlass.Questions("Horizontal Specify " & (i + 1)).CurrentFloatValue + window.StartY
                            Next i

                        Case "CL Coordinates from OS Glass (Baseline)"
                            For i = 0 To UBound(BarYCoords)
                                BarYCoords(i) = oGlass.Questions("Horizontal Specify " & (i + 1)).CurrentFloatValue + oGlass.StartY
                            Next i

                        Case "CL Coordinates from OS Glass (Continuous)"
                            ' Continuous entries are offsets from the previous bar: StartY 10 with
                            ' entries 5 and 7 gives 15 and 22. The Baseline entries above are each
                            ' measured from the origin alone.
                            BarYCoords(0) = oGlass.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                            For i = 1 To UBound(BarYCoords)
                                BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & (i + 1)).CurrentFloatValue
                            Next i

                        Case "CL Coordinates from OS Unit (Continuous)"
                            BarYCoords(0) = window.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                            For i = 1 To UBound(BarYCoords)
                                BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & (i + 1)).CurrentFloatValue
                            Next i

                        Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)" 'Specify was from main sash or glass top
                            'edge of glass.  Add main sash top, starts coordinates from DO
                            '   Not including the rabbet on first bar position
                            BarYCoords(0) = fDoTop + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue + (fThick / 2)
                            For i = 1 To UBound(BarYCoords)
                                ' Daylight entries are clear gaps between bars, but the stored
                                ' value is a bar centerline, so each step adds a full bar
                                ' thickness plus the gap. With fDoTop 0, thickness 1 and entries
                                ' 10 and 10, the centers are 10.5 and 21.5.
                                BarYCoords(i) = BarYCoords(i - 1) + fThick / 2 + oGlass.Questions("Horizontal Specify " & (i + 1)).CurrentFloatValue + (fThick / 2)
                            Next i

                    End Select

                    If InStr(CSDir, "Top to Bottom") > 0 Then

                        For i = 0 To UBound(BarYCoords)
                            ' Only entries above zero are flipped, so slots that were never filled
                            ' stay at zero.
                            If BarYCoords(i) > 0 Then
                                If InStr(RecSpec, "OS Unit") > 0 Then
                                    ' Top-to-bottom entries are mirrored about the middle of their
                                    ' reference span, y' = 2 * origin + height - y. With StartY 0,
                                    ' height 48 and y 12 the result is 36.
                                    BarYCoords(i) = window.StartY + window.Height - (BarYCoords(i) - window.StartY)
                                ElseIf InStr(RecSpec, "Glass") > 0 Then
                                    BarYCoords(i) = oGlass.StartY + oGlass.Height - (BarYCoords(i) - oGlass.StartY)
                                ElseIf InStr(RecSpec, "Daylight Opening") > 0 Then
                                    BarYCoords(i) = fDoTop + fDoHeight - (BarYCoords(i) - fDoTop)
                                End If
                            End If
                        Next

                    End If
                End If
            End If
        End If

        If BarXCoords Is Nothing = False Then
            If UBound(BarXCoords) >= 0 Then
                bBarsShift = False
                For i = 0 To lGridNumHighVis 'This should normally be PN12
                    If UCase(oGlass.Questions("Vertical Changed " & (i + 1)).CurrentStringValue) = "TRUE" Then
                        bBarsShift = True
                    End If
                Next i
                If bBarsShift = False And Not JoineryI.TESTINGCustomSpecify Then
                    BarXCoords = Nothing 'Abort x-coords
                Else
                    ' X coordinates follow the main Custom Specify Type. The lower rectangle type
                    ' only affects the Y branch above.
                    Select Case sCoordSys
                        Case "CL Coordinates from OS Unit" 'Specify was from OS unit, subtract glass left offset
                            'from each coord to make them relative to OS glass
                            For i = 0 To lGridNumHighVis - 2
                                BarXCoords(i) = oGlass.Questions("Vertical Specify " & (i + 1)).CurrentFloatValue + window.StartX
                            Next i
                        Case "CL Coordinates from OS Glass (Baseline)"
                            ' These loops fill only the visible entries. Any further slots stay
                            ' zero and sort to the front.
                            For i = 0 To lGridNumHighVis - 2
                                BarXCoords(i) = oGlass.Questions("Vertical Specify " & (i + 1)).CurrentFloatValue + oGlass.StartX
                            Next i
                        Case "CL Coordinates from OS Glass (Continuous)"
                            BarXCoords(0) = oGlass.StartX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue
                            For i = 1 To UBound(BarXCoords)
                                BarXCoords(i) = BarXCoords(i - 1) + oGlass.Questions("Vertical Specify " & (i + 1)).CurrentFloatValue
                            Next i

                        Case "CL Coordinates from OS Unit (Continuous)"
                            BarXCoords(0) = window.StartX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue
                            For i = 1 To UBound(BarXCoords)
                                BarXCoords(i) = BarXCoords(i - 1) + oGlass.Questions("Vertical Specify " & (i + 1)).CurrentFloatValue
                            Next i

                        Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"  'Specify was from main sash or glass left
                            'edge of glass.  Add main sash left, starts coordinates from DO
                            '   Not including rabbet on first grille bar
                            BarXCoords(0) = fDoLeft + oGlass.Questions("Vertical Specify 1").CurrentFloatValue + (fThick / 2)
                            For i = 1 To UBound(BarXCoords)
                                BarXCoords(i) = BarXCoords(i - 1) + fThick / 2 + oGlass.Questions("Vertical Specify " & (i + 1)).CurrentFloatValue + (fThick / 2)
                            Next i

                        Case "Hub(s) Width", "Outside to Outside"
                            ' Each entry is the full span of one symmetric pair, so its two bars
                            ' sit at window center ± entry / 2. They are written to both ends of
                            ' the array and made relative to window.StartX, unlike the other
                            ' coordinate systems. Outside to Outside first removes one bar
                            ' thickness so the span runs centerline to centerline. Width 60, entry
                            ' 20 and thickness 1 give 20.5 and 39.5.
                            If UBound(BarXCoords) >= 1 Then
                                FlankShift = 0
                                If Sspec = "Outside to Outside" Then
                                    FlankShift = fThick
                                End If
                                Select Case oGlass.GlassShape
                                    Case WindowTypes.ArchCircle, WindowTypes.Circle, WindowTypes.FixedArch, WindowTypes.Octagon, WindowTypes.SemiEllipse
                                        'We have to split and re-distribute the coords.
                                        For i = 1 To oGlass.Questions("Number of Radius Bars").CurrentFloatValue

                                            'Right hand side
                                            BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & (i)).CurrentFloatValue - FlankShift) / 2
                                            BarXCoords(i - 1) = BarXCoords(i - 1) - window.StartX 'Make relative
                                            'Left hand side
                                            BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & (i)).CurrentFloatValue - FlankShift) / 2
                                            BarXCoords(UBound(BarXCoords) - (i - 1)) = BarXCoords(UBound(BarXCoords) - (i - 1)) - window.StartX 'Make relative

                                        Next i

                                    Case WindowTypes.DomedCircleEllipse, WindowTypes.DomedSquareRectangle
                                        'Max number of radius bars will be overall patters minus 1.
                                        Select Case window.WindowType
                                            Case WindowTypes.ArchCircle, WindowTypes.Circle, WindowTypes.DomedCircleEllipse, WindowTypes.DomedSquareRectangle, WindowTypes.FixedArch, WindowTypes.Octagon, WindowTypes.OctagonArch, WindowTypes.SemiCircle, WindowTypes.SemiEllipse
                                                ' The pair count comes from the bar count
                                                ' lGridNumHigh - 1. An odd bar count leaves the
                                                ' middle slot unpaired, so 6 divisions give 5 bars
                                                ' and 2 pairs, and 5 divisions give 4 bars and 2
                                                ' pairs. For window types outside these cases, the
                                                ' count from Number of Radius Bars, or its default
                                                ' of 1, is kept.
                                                If (lGridNumHigh - 1) Mod 2 = 1 Then
                                                    iNumRadBars = CInt((lGridNumHigh - 2) / 2)
                                                Else
                                                    iNumRadBars = CInt((lGridNumHigh - 1) / 2)
                                                End If
                                            Case WindowTypes.Triangle
                                                iNumRadBars = lGridNumHigh - 1
                                        End Select


                                        'We have to split and re-distribute the coords.
                                        For i = 1 To iNumRadBars

                                            'Right hand side
                                            BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & (i)).CurrentFloatValue - FlankShift) / 2
                                            BarXCoords(i - 1) = BarXCoords(i - 1) - window.StartX 'Make relative
                                            'Left hand side
                                            BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & (i)).CurrentFloatValue - FlankShift) / 2
                                            BarXCoords(UBound(BarXCoords) - (i - 1)) = BarXCoords(UBound(BarXCoords) - (i - 1)) - window.StartX 'Make relative

                                        Next i

                                        'Screen out any minus coords
                                        For i = 1 To UBound(BarXCoords)
                                            ' Slots left at zero, such as the unpaired middle bar,
                                            ' are moved to the window center in relative
                                            ' coordinates.
                                            If BarXCoords(i) <= 0 Then
                                                BarXCoords(i) = window.Width / 2
                                            End If
                                        Next i
                                End Select

                            End If
                    End Select

                End If
            End If
        End If
        If BarXCoords Is Nothing = False Then
            ' Sorting puts bars in ascending order whatever the entry order or mirroring, with
            ' zero slots first.
            System.Array.Sort(BarXCoords)
        End If
        If BarYCoords Is Nothing = False Then
            System.Array.Sort(BarYCoords)
        End If
    End Sub
#End Region

End Class
