' Counts the lites a grille pattern divides a glass into, split into rectangle lites and radius
' lites, for the EllipseCircleDualHub, GlamourFan and RectangleCasing shapes. One CalcNumLites
' reads every count from the glass's questions and writes the results back into hidden, locked
' questions. The other takes the counts as arguments and returns results through ByRef parameters;
' its own code reads only the Pattern Configuration question. Both begin by storing joinery info
' in the shared JoineryI field, whose width/high and horizontal-division references drive every
' adjustment, and DefaultNumSpokes and GetRectNumHigh read that same field. Smaller helpers append
' limitation text, default the spoke answer, derive a rectangle row count and append lines to a
' text file.
Imports System.Math
Imports WeltaRia.BusinessObjects
Imports ZALDETIA.Ordering.Common
Imports ZALDETIA.Ordering.Primary
Imports System.IO


Partial Public Class GP12
    Inherits clsGrillePattern

    ''' <summary>
    ''' Reads the counts from oGlass's questions, works out total, rectangle and radius lite counts
    ''' for the glass shape, and stores them in three questions that end up hidden and locked.
    ''' Nothing runs when the Number of Lites question is absent. A shape other than the three
    ''' handled cases leaves every count at its zero start, so zeros are written out.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oGlass As Glass)

        ' Calculate the number of lites based on other parameters

        Dim nRectLitesMax As Single
        Dim nRadiusLites As Single
        Dim nRadiusBars As Single
        ' Width left after subtracting radius bars, twice for the ellipse shape and once for the
        ' fan. It is added to the radius count when verticals end at a radius bar, and it goes
        ' negative when the radius bars take more than the width.
        Dim nVLitesMax As Single

        Dim NumWide As Single
        Dim NumHigh As Single


        Dim NumRect As Single
        Dim NumLitesMax As Single

        Dim NumSpokes As Single
        Dim NumRadius As Single


        Dim qTemp As Question

        If oGlass.Questions("Number of Lites") Is Nothing Then

        Else

            ' Fills the shared JoineryI field that every reference test below reads.
            ' DefaultNumSpokes and GetRectNumHigh read the same field, so they see whichever
            ' joinery was fetched last.
            JoineryI = Me.GetJoineryTypeForPattern(oGlass)

            nRectLitesMax = 0
            nRadiusLites = 0
            nVLitesMax = 0

            'initialze the values to 0
            Try
                ' A missing question makes this property access throw. The empty Catch swallows
                ' the failure, but any reset after the failing line is then skipped.
                oGlass.Questions("Number of Lites").CurrentFloatValue = 0
                oGlass.Questions("Number of Rectangle Lites").CurrentFloatValue = 0
                oGlass.Questions("Number of Radius Lites").CurrentFloatValue = 0
            Catch

            End Try

            ' CInt rounds the radius bar answer to a whole number, with halves going to the even
            ' neighbour, so spoke arithmetic below multiplies by a whole count.
            NumRadius = CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue)
            NumWide = oGlass.Questions("Number Wide").CurrentFloatValue

            ' Rows of rectangle lites depend on where Number High is measured. At center subtracts
            ' the radius bars (4 high with 1 radius bar gives 3), at side keeps the answer, and by
            ' rectangle adds one. Any other reference leaves NumHigh at zero, which makes NumWide
            ' * (NumHigh - 1) negative later.
            If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Center Then
                NumHigh = oGlass.Questions("Number High").CurrentFloatValue - oGlass.Questions("Number of Radius Bars").CurrentFloatValue
            ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Side Then
                NumHigh = oGlass.Questions("Number High").CurrentFloatValue
            ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
                NumHigh = oGlass.Questions("Number High").CurrentFloatValue + 1
            End If

            ' Each shape case fills NumLitesMax, nRectLitesMax and nRadiusLites, and the question
            ' writes after the Select publish them.
            Select Case oGlass.GlassShape
                Case WindowTypes.EllipseCircleDualHub


                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Center Then
                            NumLitesMax = (oGlass.Questions("Number Wide").CurrentFloatValue) * (oGlass.Questions("Number High").CurrentFloatValue) - 2
                        ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Side Then
                            NumLitesMax = (oGlass.Questions("Number Wide").CurrentFloatValue) * (oGlass.Questions("Number High").CurrentFloatValue + 1) - 2
                        ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
                            NumLitesMax = (oGlass.Questions("Number Wide").CurrentFloatValue + 1) * (oGlass.Questions("Number High").CurrentFloatValue + 2) - 2
                        End If
                    Else
                        If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Center Then
                            NumLitesMax = (oGlass.Questions("Number Wide").CurrentFloatValue + 1) * (oGlass.Questions("Number High").CurrentFloatValue + 1) - 2
                        ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Side Then
                            NumLitesMax = (oGlass.Questions("Number Wide").CurrentFloatValue + 1) * (oGlass.Questions("Number High").CurrentFloatValue + 2) - 2
                        ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
                            NumLitesMax = (oGlass.Questions("Number Wide").CurrentFloatValue + 1) * (oGlass.Questions("Number High").CurrentFloatValue + 2) - 2
                        End If
                    End If

                    ' Spokes are optional for this shape. When the question is absent NumSpokes
                    ' stays zero, so each radius bar yields one radius lite.
                    If Not IsNothing(oGlass.Questions("Number of Spokes")) Then
                        NumSpokes = oGlass.Questions("Number of Spokes").CurrentFloatValue
                    End If

                    ' Configuration
                    If oGlass.Questions("Number Wide").CurrentFloatValue > 2 Then 'only subtract if more than 2 wide
                        Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue
                            Case Is = "Standard"
                            Case Is = "Verticals End at Horizontal"
                                '14.5  use one less vertical
                                If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                                    NumLitesMax = NumLitesMax - (oGlass.Questions("Number Wide").CurrentFloatValue - 2 - 1)
                                Else
                                    NumLitesMax = NumLitesMax - ((oGlass.Questions("Number Wide").CurrentFloatValue + 1) - 2 - 1)
                                End If
                            Case Is = "Ladder", "Border"
                                '15.2  remove verticals from lite count
                                If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                                    If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Center Then
                                        NumLitesMax = NumLitesMax - ((oGlass.Questions("Number Wide").CurrentFloatValue - 2) * (oGlass.Questions("Number High").CurrentFloatValue - 1) - 1)
                                    ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Side Then
                                        NumLitesMax = NumLitesMax - ((oGlass.Questions("Number Wide").CurrentFloatValue - 2) * (oGlass.Questions("Number High").CurrentFloatValue) - 1)
                                    ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
                                        NumLitesMax = NumLitesMax - ((oGlass.Questions("Number Wide").CurrentFloatValue - 2) * (oGlass.Questions("Number High").CurrentFloatValue) - 1)
                                    End If
                                Else
                                    If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Center Then
                                        NumLitesMax = NumLitesMax - (((oGlass.Questions("Number Wide").CurrentFloatValue + 1) - 2) * ((oGlass.Questions("Number High").CurrentFloatValue + 1) - 1) - 1)
                                    ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Side Then
                                        NumLitesMax = NumLitesMax - (((oGlass.Questions("Number Wide").CurrentFloatValue + 1) - 2) * (oGlass.Questions("Number High").CurrentFloatValue + 1) - 1)
                                    ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
                                        NumLitesMax = NumLitesMax - (((oGlass.Questions("Number Wide").CurrentFloatValue + 1) - 2) * (oGlass.Questions("Number High").CurrentFloatValue + 1) - 1)
                                    End If
                                End If
                            Case Is = "None"
                                NumLitesMax = NumLitesMax - (oGlass.Questions("Number High").CurrentFloatValue + 2)
                        End Select

                        ' Rectangle lites sit in every row but the top one. Example: Number Wide
                        ' 4, Number High 3 with an at-side reference gives 4 * 2 = 8.
                        nRectLitesMax = NumWide * (NumHigh - 1)
                        ' Each radius bar is cut by the spokes into spokes plus one pieces; 3
                        ' spokes and 1 radius bar give 4 radius lites.
                        nRadiusLites = (NumSpokes + 1) * NumRadius
                        ' With 4 wide and 1 radius bar this is 4 - 2 = 2, the number of verticals
                        ' left to meet the radius area.
                        nVLitesMax = NumWide - (NumRadius * 2)
                        ' The Horizontal Bars answer adjusts the counts first; N/A falls back to
                        ' the Pattern Configuration answer. An answer not listed changes nothing.
                        Select Case oGlass.Questions("Horizontal Bars").CurrentStringValue
                            Case Is = "Run Through"

                            Case Is = "Ladder", "Border"
                                ' A ladder or border drops the interior columns of rectangle lites
                                ' and adds one radius lite. Example: 4 wide and NumHigh 3 gives 8
                                ' - 2 * 2 = 4.
                                nRectLitesMax = nRectLitesMax - ((NumWide - 2) * (NumHigh - 1))
                                nRadiusLites = nRadiusLites + 1
                            Case Is = "N/A"
                                qTemp = oGlass.Questions("Pattern Configuration")
                                If Not IsNothing(qTemp) Then
                                    Select Case qTemp.CurrentStringValue
                                        Case Is = "Standard"
                                        Case Is = "Ladder"
                                            nRectLitesMax = nRectLitesMax - (nVLitesMax * (NumHigh - 1))
                                            nRadiusLites = nRadiusLites + 1
                                        Case Is = "Top Horizontal Ladder"
                                            nRectLitesMax = nRectLitesMax - (nVLitesMax * 1)
                                            nRadiusLites = nRadiusLites + 1
                                        Case Is = "Border"
                                            nRadiusLites = nRadiusLites + 1
                                        Case Is = "Verticals End at Horizontal"
                                    End Select
                                End If
                        End Select

                        ' The Vertical Bars answer then decides how many lites the verticals add
                        ' above the rectangle rows. End at Radius Bar adds nVLitesMax; with 4
                        ' wide, 1 radius bar and 3 spokes, radius lites become 4 + 2 = 6, and the
                        ' total becomes 8 + 6 = 14.
                        Select Case oGlass.Questions("Vertical Bars").CurrentStringValue
                            Case Is = "End at Radius Bar"
                                nRadiusLites = nRadiusLites + nVLitesMax
                            Case Is = "End at Horizontal Bar", "None"
                                nRadiusLites = nRadiusLites + 1
                            Case Is = "N/A"
                                qTemp = oGlass.Questions("Pattern Configuration")
                                If Not IsNothing(qTemp) Then
                                    Select Case qTemp.CurrentStringValue
                                        Case Is = "Standard"
                                            nRadiusLites = nRadiusLites + nVLitesMax
                                        Case Is = "Ladder"
                                        Case Is = "Border"
                                        Case Is = "Verticals End at Horizontal"
                                            nRadiusLites = nRadiusLites + 1
                                    End Select
                                End If
                        End Select
                    Else
                        ' Two wide or narrower skips every configuration rule and multiplies the
                        ' raw Number Wide and Number High answers, ignoring the division-reference
                        ' adjustment. 2 wide and 3 high gives 6, all rectangle, with radius lites
                        ' left at zero.
                        NumLitesMax = oGlass.Questions("Number Wide").CurrentFloatValue * oGlass.Questions("Number High").CurrentFloatValue
                        nRectLitesMax = NumLitesMax
                    End If

                    ' The published total is the sum of the rectangle and radius counts. In the
                    ' narrow case radius lites are still zero, so the total equals the plain
                    ' product.
                    NumLitesMax = nRectLitesMax + nRadiusLites
                    'Checking to see if door is a half circle door.
                    qTemp = oGlass.Questions.Item("Pattern Configuration")
                    If Not IsNothing(qTemp) Then
                        Select Case qTemp.CurrentStringValue
                            Case Is = "Closed Hub", "Solid Hub", "Split Hub"
                                ' Both questions must be visible; otherwise nRadiusBars keeps its
                                ' zero start and only the hub addition below reaches the radius
                                ' count.
                                If oGlass.Questions("Number of Spokes").Visible And oGlass.Questions("Number of Radius Bars").Visible Then
                                    ' When GlassShape equals 20, each radius bar contributes one
                                    ' lite per spoke rather than spokes plus one.
                                    If oGlass.GlassShape = 20 Then
                                        nRadiusBars = oGlass.Questions("Number of Spokes").CurrentFloatValue * oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                                    Else
                                        nRadiusBars = (oGlass.Questions("Number of Spokes").CurrentFloatValue + 1) * oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                                    End If
                                End If
                                ' The hub itself adds lites on top of the spoke pieces. Closed or
                                ' Solid adds a lite per spoke piece, and Split adds 4.
                                Select Case qTemp.CurrentStringValue
                                    Case Is = "Closed Hub", "Solid Hub"
                                        If oGlass.GlassShape = 20 Then
                                            nRadiusBars = nRadiusBars + oGlass.Questions("Number of Spokes").CurrentFloatValue
                                        Else
                                            nRadiusBars = nRadiusBars + (oGlass.Questions("Number of Spokes").CurrentFloatValue + 1)
                                        End If
                                    Case Is = "Open Hub"
                                        nRadiusBars = nRadiusBars + 1
                                    Case Is = "Split Hub"
                                        nRadiusBars = nRadiusBars + 4
                                End Select

                                ' Hub patterns replace the earlier totals outright. Example: 3
                                ' spokes, 1 radius bar, both visible, shape not 20, Closed Hub
                                ' gives 4 + 4 = 8 radius lites; with 4 wide and NumHigh 3 the
                                ' rectangle count is 8 and the total 16.
                                NumRect = NumWide * (NumHigh - 1)
                                NumLitesMax = nRadiusBars + NumRect
                                nRadiusLites = nRadiusBars
                                nRectLitesMax = NumRect
                        End Select
                    End If

                ' Same scheme as the ellipse case with three differences: no more-than-two-wide
                ' guard, one radius-bar width taken off for nVLitesMax, and a smaller Split Hub
                ' addition.
                Case WindowTypes.GlamourFan

                    nRectLitesMax = NumWide * (NumHigh - 1)
                    ' The spoke count is read directly here, so the Number of Spokes question has
                    ' to exist for this shape.
                    nRadiusLites = oGlass.Questions("Number of Spokes").CurrentFloatValue + 1
                    nRadiusLites = nRadiusLites * NumRadius
                    ' Example: 4 wide and 1 radius bar leave 3 verticals. With 3 spokes and End at
                    ' Radius Bar, radius lites become 4 + 3 = 7, and with NumHigh 3 the total is 8
                    ' + 7 = 15.
                    nVLitesMax = NumWide - NumRadius

                    Select Case oGlass.Questions("Horizontal Bars").CurrentStringValue
                        Case Is = "Run Through"
                        ' Only Ladder changes the counts here; a Border answer to Horizontal Bars
                        ' matches no case and leaves them as they are.
                        Case Is = "Ladder"
                            nRectLitesMax = nRectLitesMax - ((NumWide - 2) * (NumHigh - 1))
                            nRadiusLites = nRadiusLites + 1
                        Case Is = "N/A"
                            qTemp = oGlass.Questions("Pattern Configuration")
                            If Not IsNothing(qTemp) Then
                                Select Case qTemp.CurrentStringValue
                                    Case Is = "Standard"
                                    Case Is = "Ladder"
                                        ' A ladder configuration sets the rectangle count to one
                                        ' column per radius bar instead of reducing it. With 1
                                        ' radius bar and NumHigh 3 it becomes 2.
                                        nRectLitesMax = NumRadius * (NumHigh - 1)
                                        nRadiusLites = nRadiusLites + 1
                                    Case Is = "Top Horizontal Ladder"
                                        nRectLitesMax = nRectLitesMax - (nVLitesMax * 1)
                                        nRadiusLites = nRadiusLites + 1
                                    Case Is = "Verticals End at Horizontal"
                                End Select
                            End If
                    End Select

                    Select Case oGlass.Questions("Vertical Bars").CurrentStringValue
                        Case Is = "End at Radius Bar"
                            nRadiusLites = nRadiusLites + nVLitesMax
                        Case Is = "End at Horizontal Bar", "None"
                            nRadiusLites = nRadiusLites + 1
                        Case Is = "N/A"
                            qTemp = oGlass.Questions("Pattern Configuration")
                            If Not IsNothing(qTemp) Then
                                Select Case qTemp.CurrentStringValue
                                    Case Is = "Standard"
                                        nRadiusLites = nRadiusLites + nVLitesMax
                                    Case Is = "Ladder"
                                    Case Is = "Verticals End at Horizontal"
                                        nRadiusLites = nRadiusLites + 1
                                End Select
                            End If
                    End Select

                    NumLitesMax = nRectLitesMax + nRadiusLites

                    'Checking to see if door is a half circle door.
                    qTemp = oGlass.Questions.Item("Pattern Configuration")
                    If Not IsNothing(qTemp) Then
                        Select Case qTemp.CurrentStringValue
                            Case Is = "Closed Hub", "Solid Hub", "Split Hub"

                                If oGlass.Questions("Number of Spokes").Visible And oGlass.Questions("Number of Radius Bars").Visible Then
                                    If oGlass.GlassShape = 20 Then
                                        nRadiusBars = oGlass.Questions("Number of Spokes").CurrentFloatValue * oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                                    Else
                                        nRadiusBars = (oGlass.Questions("Number of Spokes").CurrentFloatValue + 1) * oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                                    End If
                                End If

                                Select Case qTemp.CurrentStringValue
                                    Case Is = "Closed Hub", "Solid Hub"
                                        If oGlass.GlassShape = 20 Then
                                            nRadiusBars = nRadiusBars + oGlass.Questions("Number of Spokes").CurrentFloatValue
                                        Else
                                            nRadiusBars = nRadiusBars + (oGlass.Questions("Number of Spokes").CurrentFloatValue + 1)
                                        End If
                                    Case Is = "Open Hub"
                                        nRadiusBars = nRadiusBars + 1
                                    Case Is = "Split Hub"
                                        ' The split hub adds 2 radius lites for this shape,
                                        ' against 4 for the ellipse shape.
                                        nRadiusBars = nRadiusBars + 2
                                End Select

                                NumLitesMax = nRadiusBars + nRectLitesMax
                                nRadiusLites = nRadiusBars
                        End Select
                    End If


                ' Width and height are re-read from the raw answers, so the division-reference
                ' height computed above plays no part for this shape.
                Case WindowTypes.RectangleCasing

                    NumWide = oGlass.Questions.Item("Number Wide").CurrentFloatValue
                    NumHigh = oGlass.Questions.Item("Number High").CurrentFloatValue

                    ' A bar-count reference takes one off each side. Example: 4 and 3 become 3 and
                    ' 2, giving 6 lites, all rectangle.
                    If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                        NumWide = NumWide - 1
                        NumHigh = NumHigh - 1
                    End If
                    NumLitesMax = NumWide * NumHigh
                    nRectLitesMax = NumLitesMax
            End Select


            ' Set Number of Lites, Number of Rectangle Lites and Number of Radius Lites from 12.1

            '---------------------------------------------------------------------------
            'Number of Lites
            qTemp = oGlass.Questions.Item("Number of Lites")
            ' Each result is stored only if its question exists. Hiding and locking keeps the
            ' derived counts out of the user's reach.
            If Not IsNothing(qTemp) Then
                qTemp.CurrentFloatValue = NumLitesMax
                qTemp.Visible = False
                qTemp.Locked = True
            End If

            'Number of Radius Lites
            qTemp = oGlass.Questions.Item("Number of Radius Lites")
            If Not IsNothing(qTemp) Then
                qTemp.CurrentFloatValue = nRadiusLites
                qTemp.Visible = False
                qTemp.Locked = True
            End If

            '---------------------------------------------------------------------------
            'Number of Rectangle Lites
            qTemp = oGlass.Questions.Item("Number of Rectangle Lites")
            If Not IsNothing(qTemp) Then
                qTemp.CurrentFloatValue = nRectLitesMax
                qTemp.Visible = False
                qTemp.Locked = True
            End If

            ' Debug mode shows the three questions again. One missing question throws, and the
            ' questions after it stay hidden.
            If Me.DebugMode = True Then
                Try
                    oGlass.Questions("Number of Lites").Visible = True
                    oGlass.Questions("Number of Radius Lites").Visible = True
                    oGlass.Questions("Number of Rectangle Lites").Visible = True
                Catch ex As Exception
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Works out the same three counts from counts passed in, returning them through NumberOfLites,
    ''' NumberOfRectangleLites and NumberOfRadiusLites. The configuration comes from the
    ''' PatternConfiguration argument rather than the Horizontal Bars and Vertical Bars answers.
    ''' NumWide and NumHigh are ByVal, so the adjustments below stay local. Shapes outside the three
    ''' cases return zeros.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oGlass As Glass, ByVal NumWide As Integer, ByVal NumHigh As Integer, ByVal NumRadius As Integer, ByVal NumSpokes As Integer, ByRef PatternConfiguration As PatternConfiguration, ByRef NumberOfLites As Integer, ByRef NumberOfRectangleLites As Integer, ByRef NumberOfRadiusLites As Integer)

        ' Calculate the number of lites based on other parameters

        Dim nRectLitesMax As Single
        Dim nRadiusBars As Single
        Dim qTemp As Question
        Dim nVLitesMax As Integer

        ' Sets the same shared JoineryI field as the question-based method, so any later
        ' DefaultNumSpokes or GetRectNumHigh call sees this joinery.
        JoineryI = Me.GetJoineryTypeForPattern(oGlass)


        NumberOfRectangleLites = 0
        NumberOfRadiusLites = 0

        'initialze the values to 0
        Try
            NumberOfLites = 0
            NumberOfRectangleLites = 0
            NumberOfRadiusLites = 0
        Catch

        End Try

        ' A bar-count reference raises only the width here; height is left to the division
        ' reference below.
        If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
            NumWide = NumWide + 1
        End If

        ' At center removes one row per radius bar (4 high with 1 radius bar gives 3). By
        ' rectangle adds one row, and at side keeps the count.
        If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Center Then
            NumHigh = NumHigh - NumRadius
        ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHigh_At_Side Then

        ElseIf JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
            NumHigh = NumHigh + 1
        End If

        Select Case oGlass.GlassShape
            Case WindowTypes.EllipseCircleDualHub

                NumberOfLites = (NumWide) * (NumHigh + 1) - 2

                ' Configuration
                If NumWide > 2 Then 'only subtract if more than 2 wide
                    ' Reached only when width, after the bar-count increment, exceeds 2. Two bars
                    ' wide becomes 3 and lands here.
                    Select Case PatternConfiguration
                        Case Is = GP12.PatternConfiguration.Standard
                        Case Is = GP12.PatternConfiguration.VerticalsEndAtHorizontal
                            '14.5  use one less vertical
                            NumberOfLites = NumberOfLites - ((NumWide - 2) - 1)
                        Case Is = GP12.PatternConfiguration.Ladder, GP12.PatternConfiguration.Border
                            '15.2  remove verticals from lite count
                            NumberOfLites = NumberOfLites - (((NumWide - 2) * NumHigh) - 1)
                    End Select

                    '15.3  exclude pie sections nWide * nHigh
                    NumberOfRectangleLites = (NumWide * (NumHigh - 1))
                    ' Example: 3 spokes and 1 radius bar give 4 radius lites, and a width of 4
                    ' leaves nVLitesMax at 4 - 2 = 2.
                    NumberOfRadiusLites = (NumSpokes + 1) * NumRadius
                    nVLitesMax = NumWide - (NumRadius * 2)
                    ' The first pass trims rectangle lites and adds the ladder or border radius
                    ' lite. VerticalsEndAtHorizontal and the hub values change nothing in this
                    ' pass.
                    Select Case PatternConfiguration
                        Case Is = GP12.PatternConfiguration.Standard
                            Case Is = GP12.PatternConfiguration.Ladder

                                NumberOfRectangleLites = NumberOfRectangleLites - (nVLitesMax * (NumHigh - 1))

                                NumberOfRadiusLites = NumberOfRadiusLites + 1
                            Case Is = GP12.PatternConfiguration.TopHorzLadder
                                NumberOfRectangleLites = NumberOfRectangleLites - (nVLitesMax * 1)

                                NumberOfRadiusLites = NumberOfRadiusLites + 1
                            Case Is = GP12.PatternConfiguration.Border

                                NumberOfRadiusLites = NumberOfRadiusLites + 1
                    End Select
                    ' The second pass adds what the verticals contribute. Standard adds
                    ' nVLitesMax, so the example above reaches 4 + 2 = 6 radius lites.
                    Select Case PatternConfiguration
                        Case Is = GP12.PatternConfiguration.Standard
                            NumberOfRadiusLites = NumberOfRadiusLites + nVLitesMax
                        Case Is = GP12.PatternConfiguration.Ladder
                        Case Is = GP12.PatternConfiguration.Border
                        Case Is = GP12.PatternConfiguration.VerticalsEndAtHorizontal
                            NumberOfRadiusLites = NumberOfRadiusLites + 1
                        ' The hub configurations and enum values 5 through 9 match this empty
                        ' case, so they add nothing here.
                        Case GP12.PatternConfiguration.ClosedHub, GP12.PatternConfiguration.SolidHub, 5 To 9
                    End Select
                Else
                    ' NumHigh here already carries the division-reference adjustment, unlike the
                    ' narrow case of the question-based method, which multiplies the raw answers.
                    NumberOfLites = (NumWide) * (NumHigh)
                    NumberOfRectangleLites = NumberOfLites
                End If

                ' For width 2 or less the radius count is still zero, so the total equals the
                ' rectangle count.
                NumberOfLites = NumberOfRectangleLites + NumberOfRadiusLites

                'Checking to see if door is a half circle door.
                Select Case PatternConfiguration
                    Case Is = GP12.PatternConfiguration.ClosedHub, GP12.PatternConfiguration.SolidHub, GP12.PatternConfiguration.SplitHub

                        ' The spoke pieces are counted without the visibility and shape-20 checks
                        ' of the question-based method.
                        nRadiusBars = (NumSpokes + 1) * NumRadius
                        qTemp = oGlass.Questions("Pattern Configuration")
                        ' The hub addition is chosen by the Pattern Configuration question's text,
                        ' not by the PatternConfiguration argument, so the two must agree, and the
                        ' question has to exist here.
                        Select Case qTemp.CurrentStringValue 'checks the self assembly type

                            Case Is = "Closed Hub", "Solid Hub"
                                nRadiusBars = nRadiusBars + (NumSpokes + 1)

                            Case Is = "Open Hub"
                                nRadiusBars = nRadiusBars + 1
                            Case Is = "Split Hub"
                                ' 4 for this shape, as in the question-based overload.
                                nRadiusBars = nRadiusBars + 4

                        End Select

                        ' Example: 3 spokes, 1 radius bar and Closed Hub give 4 + 4 = 8 radius
                        ' lites; with width 4 and NumHigh 3 the rectangle count is 8 and the total
                        ' 16.
                        nRectLitesMax = NumWide * (NumHigh - 1)
                        NumberOfLites = nRadiusBars + nRectLitesMax
                        NumberOfRadiusLites = nRadiusBars
                        NumberOfRectangleLites = nRectLitesMax
                End Select


            ' The fan does not test width, so every configuration rule applies even to narrow
            ' glass.
            Case WindowTypes.GlamourFan

                NumberOfRectangleLites = (NumWide * (NumHigh - 1))
                NumberOfRadiusLites = NumSpokes + 1
                NumberOfRadiusLites = (NumberOfRadiusLites * NumRadius)

                'this is for center rectangle lites
                nVLitesMax = NumWide - NumRadius

                ' Ladder replaces the rectangle count with one column per radius bar;
                ' TopHorzLadder removes one row of nVLitesMax lites. Both add a single radius
                ' lite.
                Select Case PatternConfiguration
                    Case Is = GP12.PatternConfiguration.Standard

                    Case Is = GP12.PatternConfiguration.Ladder

                        NumberOfRectangleLites = NumRadius * (NumHigh - 1)

                        NumberOfRadiusLites = NumberOfRadiusLites + 1
                    Case Is = GP12.PatternConfiguration.TopHorzLadder

                        NumberOfRectangleLites = NumberOfRectangleLites - (nVLitesMax * 1)

                        NumberOfRadiusLites = NumberOfRadiusLites + 1

                End Select
                ' Example: width 4, NumHigh 3, 1 radius bar, 3 spokes and Standard give 8
                ' rectangle lites and 4 + 3 = 7 radius lites, a total of 15.
                Select Case PatternConfiguration
                    Case Is = GP12.PatternConfiguration.Standard
                        NumberOfRadiusLites = NumberOfRadiusLites + nVLitesMax
                    Case Is = GP12.PatternConfiguration.Ladder
                    Case Is = GP12.PatternConfiguration.VerticalsEndAtHorizontal
                        NumberOfRadiusLites = NumberOfRadiusLites + 1
                End Select

                ' Hub configurations overwrite this total below.
                NumberOfLites = NumberOfRectangleLites + NumberOfRadiusLites

                'Checking to see if door is a half circle door.
                Select Case PatternConfiguration
                    Case Is = GP12.PatternConfiguration.ClosedHub, GP12.PatternConfiguration.SolidHub, GP12.PatternConfiguration.SplitHub
                        ' All three hub configurations add NumSpokes + 1 here, so 3 spokes and 1
                        ' radius bar give 4 + 4 = 8 radius lites whether the hub is closed, solid
                        ' or split.
                        nRadiusBars = (NumSpokes + 1) * NumRadius
                        Select Case PatternConfiguration
                            Case Is = GP12.PatternConfiguration.ClosedHub, GP12.PatternConfiguration.SolidHub, GP12.PatternConfiguration.SplitHub

                                nRadiusBars = nRadiusBars + (NumSpokes + 1)

                        End Select
                        NumberOfLites = nRadiusBars + NumberOfRectangleLites
                        NumberOfRadiusLites = nRadiusBars
                End Select

            ' Width was raised by one above for a bar-count reference, so it is lowered by two
            ' here and ends one lower, like height. With an at-side reference, 3 by 4 gives 2 * 3
            ' = 6.
            Case WindowTypes.RectangleCasing

                If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                    NumWide = NumWide - 2
                    NumHigh = NumHigh - 1
                End If
                ' Without a bar-count reference the sizes pass through as adjusted above. An
                ' at-center reference with 1 radius bar turns 3 by 4 into 3 by 3, giving 9.
                NumberOfLites = NumWide * NumHigh
                NumberOfRectangleLites = NumberOfLites
        End Select

    End Sub

    ''' <summary>
    ''' Appends Text to the Pattern Limitations answer with a double-colon separator. Repeated calls
    ''' keep adding entries, duplicates included, and the call does nothing when the question is
    ''' absent.
    ''' </summary>
    Private Sub AddPatternLimitation(ByVal oGlass As Glass, ByVal Text As String)
        If Not oGlass.Questions("Pattern Limitations") Is Nothing Then
            With oGlass.Questions("Pattern Limitations")
                .CurrentStringValue = .CurrentStringValue & "::" & Text
            End With
        End If
    End Sub

    ''' <summary>
    ''' Picks the default spoke answer from the width. It reads JoineryI without fetching it, so a
    ''' CalcNumLites call has to fill that field first.
    ''' </summary>
    Private Sub DefaultNumSpokes(ByVal oGlass As Glass, ByVal NumberWide As Integer)

        If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
            NumberWide = NumberWide + 1
        End If
        ' Width less one, less two per extra radius bar. Example: 5 bars wide becomes 6, and 2
        ' radius bars give 6 - 1 - 2 = 3. The floating result is rounded into the Integer.
        Dim NumSpokes As Integer = NumberWide - 1 - ((oGlass.Questions("Number of Radius Bars").CurrentFloatValue - 1) * 2)
        Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue
            Case Is = "Ladder", "Border"
                ' Ladder and Border are forced to 3 spokes only when the joinery asks for that.
                ' Otherwise the computed count stands.
                If JoineryI.SpokeDefaulting = SpokeDefaultOptions.Always3forLadder_Border Then
                    NumSpokes = 3
                End If
        End Select

        ' The answer is looked up by the count's text, so the Number of Spokes question needs an
        ' answer keyed by that number.
        oGlass.Questions("Number of Spokes").CurrentAnswer = oGlass.Questions("Number of Spokes").Answers(CStr(NumSpokes))

    End Sub

    ''' <summary>
    ''' Returns the number of rectangle rows. The bar-count test uses the joinery argument, but the
    ''' division reference comes from the shared JoineryI field.
    ''' </summary>
    Private Function GetRectNumHigh(ByVal oglass As Glass, ByRef joinery As JoineryInfo) As Integer

        Dim NumToReturn As Integer

        ' The floating answer is rounded into an Integer. Example: Number High 3 with a bar-count
        ' reference becomes 4, then 2 at center, 3 at side and 4 by rectangle.
        NumToReturn = oglass.Questions("Number High").CurrentFloatValue

        If joinery.WideHighReference = WideHighReference.Number_Of_Bars Then
            NumToReturn = NumToReturn + 1
        End If

        Select Case JoineryI.HorizontalDivisionReference
            Case HorizontalDivisionReference.NumberHigh_At_Center
                NumToReturn = NumToReturn - 2

            Case HorizontalDivisionReference.NumberHigh_At_Side
                NumToReturn = NumToReturn - 1

            Case HorizontalDivisionReference.NumberHighByRectangle
                'no change

        End Select

        Return NumToReturn

    End Function

    ''' <summary>
    ''' Appends one line to a fixed text file. It opens and closes the file on every call, and any
    ''' failure such as a missing folder is swallowed so callers never see it.
    ''' </summary>
    Private Sub WriteText(ByVal text As String)
        Try
            Dim sw As New System.IO.StreamWriter("c:\test\DLOSize.txt", True)
            sw.WriteLine(text)
            sw.Close()
        Catch

        End Try
    End Sub


End Class
