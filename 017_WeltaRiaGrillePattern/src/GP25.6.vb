' Holds GP25 helpers that correct pick-list answers that are not visible and work out lite counts
' and daylight-opening extents for a grille pattern. GetDOWidth, GetDOHeight and OverrideDOHeight
' share one routine. Each uses the JoineryInfo DivisionStartPoint to choose the daylight-opening
' segments or the glass segments. Each applies the negated LightSpeed head, sill and side offsets,
' passes the segments through GetCompSegments and CalcCompLengths, and reads the resulting comp
' segments. GetDOHeight ends by calling OverrideDOHeight, which can replace its height and start Y
' when horizontal bars match the head or sill. GetNumberLitesWideHigh takes lite counts from the
' glass questions, and the formula depends on the class's window type.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface

Partial Public Class GP25
    Inherits clsGrillePattern
#Region " Class Level Variable Declarations "

#End Region

#Region "Methods "

    ''' <summary>
    ''' Walks the answers in list order and stops at the first one that is either the current answer
    ''' object or, when it is not, has a StringValue equal to the question's CurrentStringValue. If
    ''' that answer is hidden, CurrentAnswer becomes the first visible answer. Because the string
    ''' test runs for every answer that is not the current object, an earlier answer with matching
    ''' text can end the scan before the current object is reached. With no match, or with no
    ''' visible answer, CurrentAnswer is left as it was.
    ''' </summary>
    Private Sub ValidateCurrentAnswer(ByVal oQ As Question)

        For Each oAns As Answer In oQ.Answers
            ' The IsNothing guard means that a question without a current answer is matched only
            ' by its string value.
            If Not IsNothing(oQ.CurrentAnswer) AndAlso oQ.CurrentAnswer Is oAns Then
                If Not oAns.Visible Then
                    'logic to set to next visible Answer
                    For Each vAns As Answer In oQ.Answers
                        If vAns.Visible Then
                            'Found 1st Available 
                            oQ.CurrentAnswer = vAns
                            Exit For

                        End If
                    Next
                End If
                ' The scan stops after the first match whether or not a replacement was made.
                Exit For

            ElseIf oQ.CurrentStringValue = oAns.StringValue Then
                If Not oAns.Visible Then
                    'logic to set to next visible Answer
                    For Each vAns As Answer In oQ.Answers
                        If vAns.Visible Then
                            'Found 1st Available 
                            oQ.CurrentAnswer = vAns
                            Exit For

                        End If
                    Next
                End If
                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' Applies only to PickList and EditPickList questions, and other question types are untouched.
    ''' An empty current answer becomes the first visible answer. A set one is matched by
    ''' BackendName and, if hidden, is swapped for the first visible answer. Example: answers A
    ''' (hidden), B and C (visible) with current answer A give B. If no answer is visible, the
    ''' current answer stays as it was, including Nothing.
    ''' </summary>
    Private Sub ValidateCurrentAnswers(ByVal oGlass As Glass)

        'DEVELOPER NOTE:  This work-around is to fix the issue of answers being sent that are not Visible.

        Dim oanswer As Answer
        For Each oQuestion As Question In oGlass.Questions
            Select Case oQuestion.QuestionType
                Case QuestionTypes.PickList, QuestionTypes.EditPickList
                    If oQuestion.CurrentAnswer Is Nothing Then
                        For Each oanswer In oQuestion.Answers
                            If oanswer.Visible Then
                                oQuestion.CurrentAnswer = oanswer
                                Exit For
                            End If
                        Next
                    Else
                        For Each oanswer In oQuestion.Answers
                            ' Matching is by BackendName, not by reference. A current answer whose
                            ' name matches no listed answer is kept even if it is hidden.
                            If oanswer.BackendName = oQuestion.CurrentAnswer.BackendName Then
                                If oanswer.Visible Then
                                    Exit For
                                Else
                                    'logic to set to next visible Answer
                                    Dim vAns As Answer
                                    For Each vAns In oQuestion.Answers
                                        If vAns.Visible Then
                                            'Found 1st Available 
                                            oQuestion.CurrentAnswer = vAns
                                            Exit For
                                        End If
                                    Next
                                    ' Ends the outer scan once a replacement has been chosen, so
                                    ' later answers are not compared against the new current
                                    ' answer.
                                    Exit For
                                End If
                            End If
                        Next
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Snaps a value to the nearest multiple of RoundTolerance. Example: 2.37 with tolerance 0.25
    ''' gives 2.37 / 0.25 = 9.48, which rounds to 9 and returns 2.25. System.Math.Round sends an
    ''' exact tie to the even multiple.
    ''' </summary>
    Public Function RoundNearest(ByVal Number As Single, ByVal RoundTolerance As Single) As Single
        ' Standard rounding algorithm yields odd numbers with preceding
        ' zeros, so round to 5 decimals first
        Dim firstRound As Double
        Dim nRound As Double = 0.00001
        ' Dividing by the Double nRound widens Number to Double, where a Single 2.37 becomes about
        ' 2.369999885559082. Rounding to five decimals first brings it back to 2.37 before the
        ' tolerance step.
        firstRound = System.Math.Round(Number / nRound) * nRound
        ' Return the final rounding
        Return CSng(System.Math.Round(firstRound / RoundTolerance) * RoundTolerance)
    End Function

    ''' <summary>
    ''' Fills NumLitesWide and, for some window types, NumLitesHigh from the glass questions. Window
    ''' types not listed in the Select leave both ByRef values as the caller passed them. The
    ''' radial-only cases (arches, circles, ovals, eyebrows) never assign NumLitesHigh.
    ''' </summary>
    Private Sub GetNumberLitesWideHigh(ByVal oGlass As Glass, ByRef NumLitesWide As Integer, ByRef NumLitesHigh As Integer)

        Dim JoineryI As JoineryInfo
        Dim GlassOverride As Glass = Nothing
        ' Joinery info is fetched with no override glass. Its WideHighReference decides below
        ' whether "Number Wide" counts lites or bars.
        JoineryI = GetPatternJoineryType(GlassOverride)

        Select Case window.WindowType
            Case WindowTypes.StickArch, WindowTypes.Fixed_Radius_Circle, WindowTypes.Full_Circle, WindowTypes.Full_Oval, WindowTypes.StickArch_With_Return, WindowTypes.Height_Oval
                Dim resultvalue As String
                resultvalue = oGlass.Questions("Hub Type").CurrentStringValue
                ' A hub layout gives two lites per radius bar plus one for an open hub, and plus
                ' two for any other hub value. Example: 3 radius bars give 7 lites for "Open Hub"
                ' and 8 otherwise.
                If resultvalue = "Open Hub" Then
                    NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 1))
                Else
                    If resultvalue = "Closed Hub" Then
                        NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 2))
                    Else
                        NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 2))
                    End If
                End If
            Case WindowTypes.Sash_and_Transom, WindowTypes.Transom_and_Sash, WindowTypes.Sash_and_Arch_Transom, WindowTypes.Transom_and_Arch_Sash

                ' With a lower rectangle pattern, the width comes from "Number Wide". It is taken
                ' as is for Daylight_Opening and plus one for Number_Of_Bars, so 4 bars give 5
                ' lites. Any other reference leaves NumLitesWide unchanged.
                If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        NumLitesWide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue)
                    ElseIf JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                        NumLitesWide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue) + 1
                    End If
                Else
                    Dim resultvalue As String
                    resultvalue = oGlass.Questions("Hub Type").CurrentStringValue
                    If resultvalue = "Open Hub" Then
                        NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 1))
                    Else
                        NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 2))
                    End If
                End If

                ' The height count is taken directly from "Number High" for both reference kinds.
                NumLitesHigh = CInt(oGlass.Questions("Number High").CurrentFloatValue)
            Case WindowTypes.Oval_Circle, WindowTypes.Top_Oval, WindowTypes.EyeBrow_Arch
                ' These shapes have one more lite than radius bars. Example: 2 bars give 3 lites.
                NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1))
            Case WindowTypes.Arch_and_Rectanagle, WindowTypes.Oval_and_Rectangle, WindowTypes.EyeBrow_Arch_and_Rectangle
                If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        NumLitesWide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue)
                    ElseIf JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                        NumLitesWide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue) + 1
                    End If
                Else
                    ' Without a lower rectangle pattern, the width falls back to the radius-bar
                    ' count plus one, not the hub formula used for the sash and transom types.
                    NumLitesWide = CInt(CSng(oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1))
                End If

                NumLitesHigh = CInt(oGlass.Questions("Number High").CurrentFloatValue)
        End Select

    End Sub

    ''' <summary>
    ''' The only value returned is DLOHeight, read straight from oGlass.DOHeight. No width is
    ''' produced despite the name. FramePitch prefers "Frame Radius Point Offset", and for StickArch
    ''' or Oval_Circle only it falls back to "Frame Short Side".
    ''' </summary>
    Private Sub GetSpecifyDLOWidthHeight(ByVal oGlass As Glass, ByRef DLOHeight As Single)

        Dim JoineryI As JoineryInfo
        Dim GlassOverride As Glass = Nothing
        JoineryI = GetPatternJoineryType(GlassOverride)

        '----------------------------------------------------
        'Create variables for Bar Thickness and Frame Pitch
        'Required to size this lite
        '----------------------------------------------------

        Dim BarThickness As Single
        BarThickness = Me.Grilleapp.BarThickness
        Dim FramePitch As Single
        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            FramePitch = window.Dimensions("Frame Radius Point Offset").Value
        ElseIf window.WindowType = WindowTypes.StickArch Or _
               window.WindowType = WindowTypes.Oval_Circle Then
            If Not window.Dimensions("Frame Short Side") Is Nothing Then
                FramePitch = window.Dimensions("Frame Short Side").Value
            End If
        End If
        DLOHeight = oGlass.DOHeight
    End Sub

    ''' <summary>
    ''' Finds the daylight-opening start X and width through the ByRef parameters, using the first
    ''' comp segment that CalcCompLengths produces. JoineryI supplies both the choice of segment
    ''' source and the LightSpeed offsets.
    ''' </summary>
    Private Function GetDOWidth(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartX As Single, ByRef DOWidth As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim DOSidelight As Single
        Dim RelativeDOStartPointX As Single
        Dim RelativeDOStartPointY As Single
        Dim SL As CompSettings

        Dim TotalWidth As Single
        Dim TotalHeight As Single
        Dim SegList As SegmentList
        Dim CL() As CompSegment

        Dim FramePitch As Single
        Dim FrameXA As Single
        Dim FrameYA As Single
        Dim FramePA As Single
        ' "Frame Radius Point Offset" is preferred, and "Frame Short Side" is read only when the
        ' former is absent.
        If Not owindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
            FramePitch = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not owindow.Dimensions("Frame Short Side") Is Nothing Then
            FramePitch = owindow.Dimensions("Frame Short Side").Value
        End If

        ' Each naming family is assumed to provide both axes. YA is read without its own presence
        ' check once XA is found, and the same holds for the X-Axis and Y-Axis pair.
        If Not owindow.Dimensions("Frame XA") Is Nothing Then
            FrameXA = owindow.Dimensions("Frame XA").Value
            FrameYA = owindow.Dimensions("Frame YA").Value
        ElseIf Not owindow.Dimensions("Frame X-Axis") Is Nothing Then
            FrameXA = owindow.Dimensions("Frame X-Axis").Value
            FrameYA = owindow.Dimensions("Frame Y-Axis").Value
        End If

        If Not owindow.Dimensions("Frame Pitch Angle") Is Nothing Then
            FramePA = owindow.Dimensions("Frame Pitch Angle").Value
        End If


        '*****
        ' Assign opening coordinates 
        '*****

        If JoineryI.DivisionStartPoint = GP25.DivisionStartPointEnum.Daylight_Opening Then
            RelativeDOStartPointX = oGlass.DOStartX - owindow.StartX
            RelativeDOStartPointY = oGlass.DOStartY - owindow.StartY
        Else
            RelativeDOStartPointX = oGlass.StartX - owindow.StartX
            RelativeDOStartPointY = oGlass.StartY - owindow.StartY
        End If


        ' With a Daylight_Opening division start point the opening's DO extents and DOSegments are
        ' measured. Otherwise the full glass extents and GlassSegments are used.
        If JoineryI.DivisionStartPoint = GP25.DivisionStartPointEnum.Daylight_Opening Then
            TotalWidth = oGlass.DOWidth
            TotalHeight = oGlass.DOHeight
            SegList = oGlass.DOSegments
        Else
            TotalWidth = oGlass.Width
            TotalHeight = oGlass.Height
            SegList = oGlass.GlassSegments
        End If

        '*****
        ' Get non DO Sized Sidelights limits adjacent to this DO 
        '*****

        DOSidelight = JoineryI.LightSpeedWidthOffset

        Dim LSSillO As Single
        Dim LSHeadO As Single

        LSSillO = JoineryI.LightSpeed_SillOffset
        LSHeadO = JoineryI.LightSpeed_HeadOffset

        '*****
        ' Apply DO Head, Sill, and Side offsets
        '*****

        SL.HeadO = -LSHeadO
        ' The head, sill and side offsets are passed to CalcCompLengths with their signs flipped.
        SL.SideO = -DOSidelight
        SL.SillO = -LSSillO

        '*****
        ' Validate Segment List for our GlassSegments
        '*****
        If Not IsNothing(SegList) Then
            '*****
            ' Save and Evaluate each side of the Opening
            '*****
            Dim CS() As CompSegment

            ' The segments are interpreted with the glass shape and facing before lengths are
            ' computed. When the chosen segment list is Nothing, CL stays Nothing.
            CS = GetCompSegments(SegList, oGlass.GlassShape, oGlass.GlassFacing)

            CL = CalcCompLengths(CS, SL)
        End If

        Dim DOX As Single
        Dim DOW As Single
        ' With no comp segments, DOX and DOW keep their default 0, so both outputs become 0. Only
        ' element 0's overall start X and width are used.
        If Not IsNothing(CL) Then
            If CL.Length > 0 Then
                DOX = CL(0).OAStartX
                DOW = CL(0).OAWidth
            End If
        End If

        ' **************************************
        ' CODE TO ASSIGN THE DO START X VARIABLE
        ' **************************************
        DOStartX = DOX

        ' **************************************
        ' CODE TO ASSIGN THE DO WIDTH VARIABLE
        ' **************************************
        DOWidth = DOW

    End Function

    ''' <summary>
    ''' Finds the daylight-opening start Y and height through the ByRef parameters. It uses the same
    ''' segment choice and offsets as GetDOWidth, then lets OverrideDOHeight replace the result for
    ''' bars that match the head or sill.
    ''' </summary>
    Private Function GetDOHeight(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartY As Single, ByRef DOHeight As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim DOToplight As Single
        Dim RelativeDOStartPointX As Single
        Dim RelativeDOStartPointY As Single
        Dim SL As CompSettings

        Dim TotalWidth As Single
        Dim TotalHeight As Single
        Dim SegList As SegmentList
        Dim CL() As CompSegment
        Dim FramePitch As Single
        Dim FrameXA As Single
        Dim FrameYA As Single
        Dim FramePA As Single
        If Not owindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
            FramePitch = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not owindow.Dimensions("Frame Short Side") Is Nothing Then
            FramePitch = owindow.Dimensions("Frame Short Side").Value
        End If

        If Not owindow.Dimensions("Frame XA") Is Nothing Then
            FrameXA = owindow.Dimensions("Frame XA").Value
            FrameYA = owindow.Dimensions("Frame YA").Value
        ElseIf Not owindow.Dimensions("Frame X-Axis") Is Nothing Then
            FrameXA = owindow.Dimensions("Frame X-Axis").Value
            FrameYA = owindow.Dimensions("Frame Y-Axis").Value
        End If

        If Not owindow.Dimensions("Frame Pitch Angle") Is Nothing Then
            FramePA = owindow.Dimensions("Frame Pitch Angle").Value
        End If


        '*****
        ' Assign opening coordinates 
        '*****

        If JoineryI.DivisionStartPoint = GP25.DivisionStartPointEnum.Daylight_Opening Then
            RelativeDOStartPointX = oGlass.DOStartX - owindow.StartX
            RelativeDOStartPointY = oGlass.DOStartY - owindow.StartY
        Else
            RelativeDOStartPointX = oGlass.StartX - owindow.StartX
            RelativeDOStartPointY = oGlass.StartY - owindow.StartY
        End If


        If JoineryI.DivisionStartPoint = GP25.DivisionStartPointEnum.Daylight_Opening Then
            TotalWidth = oGlass.DOWidth
            TotalHeight = oGlass.DOHeight
            SegList = oGlass.DOSegments
        Else
            TotalWidth = oGlass.Width
            TotalHeight = oGlass.Height
            SegList = oGlass.GlassSegments
        End If

        '*****
        ' Get non DO Sized Sidelights limits adjacent to this DO 
        '*****

        DOToplight = JoineryI.LightSpeedWidthOffset

        Dim LSSillO As Single
        Dim LSHeadO As Single

        LSSillO = JoineryI.LightSpeed_SillOffset
        LSHeadO = JoineryI.LightSpeed_HeadOffset

        '*****
        ' Apply DO Head, Sill, and Side offsets
        '*****

        SL.HeadO = -LSHeadO
        ' The side offset again comes from LightSpeedWidthOffset, so this CompSettings is built
        ' the same way as in GetDOWidth.
        SL.SideO = -DOToplight
        SL.SillO = -LSSillO

        '*****
        ' Validate Segment List for our GlassSegments
        '*****
        If Not IsNothing(SegList) Then
            '*****
            ' Save and Evaluate each side of the Opening
            '*****
            Dim CS() As CompSegment

            ' This is the same segment conversion as in GetDOWidth. A Nothing segment list leaves
            ' CL Nothing and the height and start Y at 0.
            CS = GetCompSegments(SegList, oGlass.GlassShape, oGlass.GlassFacing)

            CL = CalcCompLengths(CS, SL)
        End If

        Dim DOH As Single
        Dim DOY As Single
        If Not IsNothing(CL) Then
            ' The first comp segment's overall height and start Y are the default result.
            If CL.Length > 0 Then
                DOH = CL(0).OAHeight
                DOY = CL(0).OAStartY
            End If

            ' *********************************************
            ' CODE TO ASSIGN THE Default DO Height VARIABLES
            Dim BOTY As Single
            Dim BOBY As Single
            BOBY = -999
            BOTY = -999


            Dim MinY As Single
            Dim OE As CompSegment
            For Each OE In CL
                MinY = -999


                '*****
                ' Bottom Segments:
                '*****

                If OE.Orientation = GP25.CSOrientation.Sill Then
                    MinY = OE.StartPoint.Y

                    If MinY < OE.EndPoint.Y Then
                        MinY = OE.EndPoint.Y
                    End If
                    If Not IsNothing(OE.RadSeg) Then
                        MinY = OE.RadiusBox.EndPoint.Y
                    End If

                    If BOBY < MinY Then

                        BOBY = MinY

                    End If
                    '*****
                    ' Top Segments:
                    '*****

                ElseIf OE.Orientation = GP25.CSOrientation.Head Then

                    MinY = OE.StartPoint.Y
                    If MinY < OE.EndPoint.Y Then
                        MinY = OE.EndPoint.Y
                    End If
                    If Not IsNothing(OE.RadSeg) Then
                        MinY = OE.RadiusBox.EndPoint.Y
                    End If


                    If BOTY < MinY Then
                        BOTY = MinY
                    End If
                End If
            Next
            DOHeight = BOTY - BOBY
        End If


        ' *****
        ' CODE TO ASSIGN THE DO START Y VARIABLE
        ' *****
        DOStartY = DOY

        ' *****
        ' CODE TO ASSIGN THE DO HEIGHT VARIABLE
        ' *****
        DOHeight = DOH
        ' The outputs now hold the first segment's values, or 0 when there were none. This call
        ' must come last because it can overwrite both with head-to-sill measurements.
        OverrideDOHeight(oGlass, owindow, DOStartY, DOHeight, JoineryI)
    End Function
    ''' <summary>
    ''' Replaces DOStartY and DOHeight only when "Horizontal Bar Type" is answered "Match Head" or
    ''' "Match Sill". In every other case, including when the question lookup gives Nothing or has
    ''' no current answer, both ByRef values stay as passed in.
    ''' </summary>
    Private Function OverrideDOHeight(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartY As Single, ByRef DOHeight As Single, ByRef JoineryI As JoineryInfo) As Single

        Dim DOToplight As Single
        Dim SL As CompSettings

        Dim TotalWidth As Single
        Dim TotalHeight As Single
        Dim SegList As SegmentList
        Dim CL() As CompSegment

        '*****
        ' Assign opening coordinates 
        '*****

        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            TotalWidth = oGlass.DOWidth
            TotalHeight = oGlass.DOHeight
            ' The segment source follows the same DivisionStartPoint rule as GetDOHeight, so the
            ' override measures the same outline.
            SegList = oGlass.DOSegments
        Else
            TotalWidth = oGlass.Width
            TotalHeight = oGlass.Height
            SegList = oGlass.GlassSegments
        End If

        '*****
        ' Get non DO Sized Sidelights limits adjacent to this DO 
        '*****

        DOToplight = JoineryI.LightSpeedWidthOffset

        Dim LSSillO As Single
        Dim LSHeadO As Single

        LSSillO = JoineryI.LightSpeed_SillOffset
        LSHeadO = JoineryI.LightSpeed_HeadOffset

        '*****
        ' Apply DO Head, Sill, and Side offsets
        '*****

        SL.HeadO = -LSHeadO
        ' These offsets must match those in GetDOHeight for the comp segments to line up with the
        ' default height.
        SL.SideO = -DOToplight
        SL.SillO = -LSSillO

        '*****
        ' Validate Segment List for our GlassSegments
        '*****
        If Not IsNothing(SegList) Then
            '*****
            ' Save and Evaluate each side of the Opening
            '*****
            Dim CS() As CompSegment

            CS = GetCompSegments(SegList, oGlass.GlassShape, oGlass.GlassFacing)

            CL = CalcCompLengths(CS, SL)
        End If

        If Not IsNothing(CL) Then
            Dim oQuestion As Question = oGlass.Questions("Horizontal Bar Type")
            If (Not IsNothing(oQuestion)) Then
                If (Not IsNothing(oQuestion.CurrentAnswer)) Then
                    Select Case oQuestion.CurrentAnswer.BackendName
                        ' Only these two backend names trigger the head-to-sill measurement.
                        Case "Match Head", "Match Sill"
                            Dim BOBY As Single
                            Dim BOTY As Single
                            ' -999 serves as the floor, so any head or sill Y above it replaces
                            ' it. If no head segment exists, BOTY stays -999 and the height
                            ' becomes -999 minus the sill Y.
                            BOBY = -999
                            BOTY = -999

                            Dim MinY As Single
                            Dim OE As CompSegment
                            For Each OE In CL
                                MinY = -999

                                Select Case OE.Orientation
                                    Case CSOrientation.Sill, CSOrientation.Head

                                        ' Despite its name, MinY holds the higher of the segment's
                                        ' start and end Y. A segment with a radius part uses its
                                        ' RadiusBox end Y instead. Example: a sloped head from Y
                                        ' 30 to Y 36 gives 36.
                                        MinY = OE.StartPoint.Y
                                        If MinY < OE.EndPoint.Y Then
                                            MinY = OE.EndPoint.Y
                                        End If
                                        If Not IsNothing(OE.RadSeg) Then
                                            MinY = OE.RadiusBox.EndPoint.Y
                                        End If

                                        ' The highest Y among head segments goes to BOTY, and the
                                        ' highest among sill segments goes to BOBY.
                                        Select Case OE.Orientation

                                            Case CSOrientation.Head
                                                If BOTY < MinY Then
                                                    BOTY = MinY
                                                End If
                                            Case CSOrientation.Sill
                                                If BOBY < MinY Then
                                                    BOBY = MinY

                                                End If

                                        End Select

                                End Select
                            Next
                            ' Example: a sill at Y 0 and a head at Y 40 give a height of 40.
                            DOHeight = BOTY - BOBY
                            ' The start Y becomes the sill's highest point, so the opening is
                            ' measured upward from the sill.
                            DOStartY = BOBY


                    End Select
                End If
            End If
        End If

    End Function

#End Region

End Class
