' Reorders a window's glass list, builds a cut-length copy of a glass pane for grille drawing, and
' sets which specify questions on a pane are visible. The Sub form of ReorderGlass runs the
' Function form on the pattern's own list and stores any list that comes back on both the pattern
' and its window, so the two stay in step. GetCutLengthGlass writes its results into the grille
' structure passed by reference: it replaces the structure's bar list and, when cut-length
' segments result, its Glass. SetSpecifyVisibility first hides the numbered specify questions. It
' then reveals only as many as the chosen specify type and the wide and high counts call for.
Imports System.Math
Imports ZALDETIA.Ops.frmMain
Imports ZALDETIA.Math.MathFunctions


Partial Public Class GP25
    Inherits clsGrillePattern

#Region " Re-Order Functions "

    ''' <summary>
    ''' Passing True restores the stored original list; if the Function returns Nothing, the current
    ''' glass is left unchanged.
    ''' </summary>
    Public Sub ReorderGlass(Optional ByVal ResetToOriginal As Boolean = False)
        Dim tGL1 As New GlassList

        tGL1 = ReorderGlass(Me.glass, ResetToOriginal)
        If Not IsNothing(tGL1) Then
            Me.glass = tGL1
            Me.window.glass = tGL1
        End If
    End Sub

    Public Function ReorderGlass(ByVal FullGlassList As GlassList, Optional ByVal ResetToOriginal As Boolean = False) As GlassList
        Dim tGL1, tGL2 As GlassList

        ' Reset skips all reordering and returns the stored original list as it is, even when that
        ' is Nothing.
        If ResetToOriginal Then
            tGL2 = New GlassList
            tGL2 = Me.OrigWindowGlassList
            Return tGL2
        End If

        tGL1 = CType(FullGlassList, GlassList)
        ' A custom reorder is tried first, and its result wins whenever it is not Nothing.
        Dim tGL3 As GlassList = CType(CustomReorderGlass(CType(Me.window, Window), tGL1), GlassList)

        If IsNothing(tGL3) Then

            Dim tGlassCount As Integer = CType(FullGlassList, GlassList).Count
            ' This fallback runs when no custom order applies. Exactly two panes are swapped, so
            ' [A, B] becomes [B, A]; any other count, including one or zero, is returned in the
            ' given order.
            Select Case tGlassCount
                Case 2
                    '2 glass units: for top down pairs, ensure top one is first
                    tGL2 = New GlassList
                    tGL2.Add(FullGlassList(1))
                    tGL2.Add(FullGlassList(0))

                    Return tGL2
                Case Else
                    Return tGL1
            End Select
        Else
            Return tGL3
        End If

    End Function

#End Region

#Region " CutLengthGlass"

    ''' <summary>
    ''' Runs only when the structure draws to cut length with a positive bar thickness; otherwise
    ''' the structure is untouched. Inside that case the bar list is replaced, so it ends empty if
    ''' the pane has no usable segments.
    ''' </summary>
    Public Sub GetCutLengthGlass(ByVal oGlass As Glass, ByRef GBStructure As GP25.baseGrilleStructure)
        Dim tCutLengthSegments As New SegmentList

        Dim tWidth, tHeight As Single
        Dim tSegs As SegmentList
        Dim tSurroundSide, tSurroundSill, tSurroundHead, tHubWidth As Single
        If GBStructure.DrawToCutLength And GBStructure.BarThickness > 0 Then
            tCutLengthSegments = New SegmentList
            GBStructure.GBList = New GrilleBarList

            '22-May-2006: LR92
            tSurroundSill = GBStructure.CopingOffsetSill
            tSurroundSide = GBStructure.CopingOffsetSide
            tSurroundHead = GBStructure.CopingOffsetHead

            '01-Oct-2007: LRCWL-6929
            If GBStructure.CopingStartPoint = DivisionStartPointEnum.Glass Then
                tSegs = oGlass.GlassSegments
            Else
                tSegs = oGlass.DOSegments
            End If

            ' Without a surround, the hub, side and head widths stay at zero and only the coping
            ' offsets reach DrawSurround.
            If GBStructure.SurroundSettings.HasSurround Then
                tSurroundSill = GBStructure.SurroundSettings.SurroundSillOffsetfromDLO
                tSurroundSide = GBStructure.SurroundSettings.SurroundSideOffsetfromDLO
                tSurroundHead = GBStructure.SurroundSettings.SurroundHeadOffsetfromDLO

                tHubWidth = GBStructure.SurroundSettings.SurroundSillWidth
                tWidth = GBStructure.SurroundSettings.SurroundSideWidth
                tHeight = GBStructure.SurroundSettings.SurroundHeadWidth
            End If


            If Not (IsNothing(tSegs)) Then
                If tSegs.Count > 0 Then


                    ' DrawSurround returns the grille bars and is also handed the list from which
                    ' the cut-length outline is read below.
                    GBStructure.GBList = DrawSurround(tSegs, oGlass.GlassShape, tSurroundSill, tSurroundSide, _
                                                      tSurroundHead, tHubWidth, tWidth, tHeight, tCutLengthSegments)

                End If
            End If

            '2. Translate corner points to numerical rectangle OA values
            If tCutLengthSegments.Count > 0 Then

                GBStructure.Glass = New Glass


                ' GetOAValues derives the overall start point, width and height from the
                ' cut-length segments into the new glass's daylight-opening fields.
                GetOAValues(tCutLengthSegments, GBStructure.Glass.DOStartX, GBStructure.Glass.DOStartY, _
                            GBStructure.Glass.DOWidth, GBStructure.Glass.DOHeight)

                ' The rest of the geometry is copied from the real pane, so only the daylight
                ' opening differs.
                GBStructure.Glass.GlassFacing = oGlass.GlassFacing
                GBStructure.Glass.GlassSegments = oGlass.GlassSegments
                GBStructure.Glass.GlassShape = oGlass.GlassShape
                GBStructure.Glass.Height = oGlass.Height
                GBStructure.Glass.StartX = oGlass.StartX
                GBStructure.Glass.StartY = oGlass.StartY
                GBStructure.Glass.Width = oGlass.Width


                ' The copy's daylight-opening segments become the cut-length outline, while its
                ' glass segments stay those of the real pane.
                GBStructure.Glass.DOSegments = tCutLengthSegments


            End If
        End If

    End Sub

    Private Sub SetSpecifyVisibility(ByVal oGlass As Glass)

        Dim oGBL As New GrilleBarList
        Dim MinBarThickness As Single
        Dim tStr1 As String = ""
        Dim i As Integer

        '01-Aug-2007 LRCWL-6811
        '08.05.2022 #3910
        MinBarThickness = Grilleapp.BarThickness
        i = 1

        ' Questions are hidden from number 1 upward. The loop stops at the first missing number,
        ' so any question after a gap is not touched.
        Do While Not IsNothing(oGlass.Questions("Vertical Specify " & i))
            oGlass.Questions("Vertical Specify " & i).Visible = False
            i += 1
        Loop

        i = 1

        Do While Not IsNothing(oGlass.Questions("Horizontal Specify " & i))
            oGlass.Questions("Horizontal Specify " & i).Visible = False
            i += 1
        Loop

        ' Everything below runs only when the pane has a Custom Specify Type question.
        If Not IsNothing(oGlass.Questions("Custom Specify Type")) Then
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                oGlass.Questions("Custom Specify Type").Visible = True
            Else
                oGlass.Questions("Custom Specify Type").Visible = False
            End If
            ' tStr1 stays empty unless the division type contains Specify, and an empty type later
            ' leads to no specify fields being shown.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                tStr1 = oGlass.Questions("Custom Specify Type").CurrentStringValue
            End If

            If Not IsNothing(oGlass.Questions("Custom Specify Direction")) Then

                If oGlass.Questions("Custom Specify Type").Visible Then
                    ' Coordinate and plain daylight types let the user choose the direction,
                    ' unless the joinery setting allows only one direction; then that answer is
                    ' set and the question is hidden. Every other type forces a fixed direction
                    ' and hides the question.
                    Select Case tStr1
                        Case "Daylight Opening", "CL Coordinates from OS Unit (Continuous)", _
                            "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)", _
                            "CL Coordinates from OS Glass (Continuous)"

                            oGlass.Questions("Custom Specify Direction").Answers.ShowAllAnswers()

                            With JoineryI
                                Select Case .CustomSpecifyDirectionApplicable
                                    Case CustomSpecifyDirections.LeftToRight_BottomToTop_Only
                                        oGlass.Questions("Custom Specify Direction").Visible = False
                                        oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                                    Case CustomSpecifyDirections.LeftToRight_TopToBottom_Only
                                        oGlass.Questions("Custom Specify Direction").Visible = False
                                        oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")

                                    Case Else
                                        oGlass.Questions("Custom Specify Direction").Visible = True
                                End Select
                            End With

                        Case "Daylight Opening (Left to Right, Top to Bottom)"
                            oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom").Visible = True
                            oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                            oGlass.Questions("Custom Specify Direction").Visible = False
                        Case Else
                            oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                            oGlass.Questions("Custom Specify Direction").Visible = False
                    End Select

                Else
                    oGlass.Questions("Custom Specify Direction").Visible = False
                End If

            End If


            Dim tCtr, tCtr1 As Integer
            ' The conversion rounds a fractional answer to the nearest integer, with halves going
            ' to the even number.
            tCtr1 = CType(oGlass.Questions("Number Wide").CurrentFloatValue, Integer)
            tCtr = CType(oGlass.Questions("Number High").CurrentFloatValue, Integer)

            ' When counts are entered as bars, one is added to each count before the rules below
            ' are applied.
            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                tCtr1 += 1
                tCtr += 1
            End If

            ' Each count n below shows fields 1 to n-1. Baseline types keep n, so 3 wide shows 2
            ' vertical fields. Continuous and daylight types add one when n > 1, so 3 wide shows
            ' 3.
            Select Case tStr1
                Case "CL Coordinates from OS Unit", _
                    "CL Coordinates from OS Glass (Baseline)"

                    '26-Nov-2007
                    'Donothing

                Case "Daylight Opening", _
                    "Daylight Opening (Left to Right, Top to Bottom)", _
                    "CL Coordinates from OS Glass (Continuous)", _
                    "CL Coordinates from OS Unit (Continuous)"

                    If tCtr1 > 1 Then tCtr1 += 1
                    If tCtr > 1 Then tCtr += 1

                Case Else
                    ' Hub and outside-to-outside types ask for only half of a symmetric layout.
                    ' Even n becomes n/2 and odd n becomes (n+1)/2, so 4 wide shows 1 field and 5
                    ' wide shows 2. All other types set both counts to zero, so no fields are
                    ' shown.
                    If tStr1 = "Hub(s) Width" OrElse tStr1 = "Outside to Outside" Then
                        If tCtr1 Mod 2 = 0 Then
                            tCtr1 = tCtr1 / 2 - 1
                        Else
                            tCtr1 = (tCtr1 - 1) / 2
                        End If
                        tCtr1 += 1
                        If tCtr Mod 2 = 0 Then
                            tCtr = tCtr / 2 - 1
                        Else
                            tCtr = (tCtr - 1) / 2
                        End If
                        tCtr += 1
                    Else
                        tCtr1 = 0
                        tCtr = 0
                    End If
            End Select

            ' Missing questions are skipped, so a count larger than the questions available just
            ' shows all that exist.
            For i = 1 To tCtr1 - 1
                If Not (IsNothing(oGlass.Questions("Vertical Specify " & i))) Then
                    oGlass.Questions("Vertical Specify " & i).Visible = True
                End If
            Next
            For i = 1 To tCtr - 1
                If Not (IsNothing(oGlass.Questions("Horizontal Specify " & i))) Then
                    oGlass.Questions("Horizontal Specify " & i).Visible = True
                End If
            Next

        End If
    End Sub


#End Region


End Class
