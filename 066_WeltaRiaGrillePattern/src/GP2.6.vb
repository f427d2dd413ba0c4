Partial Public Class GP2
    Inherits clsGrillePattern
#Region "Pattern Specific Methods and Functions"
    ''' <summary>
    ''' Sets which grille questions and answers one pane shows and locks. It moves bar DLOs up to
    ''' the joinery minimum and applies ladder, support bar, spoke and Frank rules. Some steps also
    ''' write values to the other panes in glass.
    ''' </summary>
    Public Overloads Sub SetVisibility(ByVal oglass As Glass)
        Dim oAnswer As Answer
        Dim oQuestion As Question
        'Variables for moving the dlo and spokes
        Dim lngQCounter As Integer
        Dim dMoveX As Single
        Dim dMoveY As Single
        Dim dMoveDLO As Single
        Dim oDLOList As SegmentList
        Dim dMinDLO As Single
        Dim dMaxDLO As Single
        Dim blnSetDLO As Boolean
        Dim blnSetSpokes As Boolean
        Dim strMsg As String
        Dim dSegLength As Single
        Dim willFit As Boolean
        Dim dTempDLO As Single
        Dim lngGlassCount As Integer
        Dim blnSameGls As Boolean
        Dim blnDescChanged As Boolean
        Dim blnShowNone As Boolean
        Dim blnLadderOK As Boolean
        Dim blnLadderLock As Boolean
        Dim dTopLength As Single
        Dim dRightLength As Single
        Dim dBottomLength As Single
        Dim blnNoneOK As Boolean
        Dim dBarDLO As Single
        Dim dMinCenter As Single
        Dim oOtherAnswer As Answer
        Dim lngGlsCount As Integer
        Dim blnCountEntered As Boolean
        Dim strVB As String
        Dim strHB As String
        Dim istartcenterline As GP2.DivisionStartPointEnum
        Dim iBarAlign As GP2.DivisionType
        Dim iStdHorzBars As GP2.HorizontalBarOptions
        Dim iStdVertBars As GP2.VerticalBarOptions
        Dim MinRadiusDistance As Single
        Dim uHorValid As Boolean
        Dim uVertValid As Boolean
        Dim dYIntersect As Single
        Dim dglYdist As Single
        Dim TempY As Single
        Dim TempX As Single
        Dim dglXdist As Single
        Dim oSeg As RadiusSegment
        Dim oComponentSegment As GP2.CompSegment
        Dim othergls As Glass
        Dim oGls As Glass
        Dim blnTest As Boolean
        Dim iParameterHigh As Integer
        Dim oHeadQuestion As Question
        Dim oSideQuestion As Question

        'First find out if the pattern is a mulitple question set pattern and validate glass count
        JoineryI = GetPatternJoineryType(oglass)
        GetDOWidth(oglass, window, dMoveX, dglYdist, JoineryI)
        GetDOHeight(oglass, window, dMoveY, dglXdist, JoineryI)
        blnSameGls = True
        For Each othergls In glass
            oQuestion = othergls.Questions("Grille Division Type")
            If InStr(oQuestion.CurrentStringValue, "Custom", CompareMethod.Binary) = 0 Then
                blnSameGls = False
                Exit For
            End If
        Next

        blnNoneOK = True
        lngGlsCount = glass.Count
        lngGlassCount = 1
        dMinDLO = JoineryI.MinDaylightOpening
        dMaxDLO = JoineryI.MaxDaylightOpening
        blnCountEntered = True
        ' With two or more panes, only the pane that is the first in the collection (compared by
        ' reference) counts as the one where the count was entered. Later panes may have their
        ' division type locked.
        If glass.Count >= 2 Then
            If oglass Is glass(0) Then
                blnCountEntered = True
            Else
                blnCountEntered = False
            End If
        End If

        'Get pattern information and validate type
        JoineryI = GetPatternJoineryType(oglass)
        istartcenterline = JoineryI.DivisionStartPoint
        iBarAlign = JoineryI.DivisionEndPoint
        iStdHorzBars = JoineryI.StandardHorzBars
        iStdVertBars = JoineryI.StandardVertBars
        Dim dLightedSpeedSillOffset As Single
        Dim dLightedSpeedHeadOffset As Single
        Dim dLightedSpeedWidthOffset As Single

        dLightedSpeedWidthOffset = JoineryI.LightSpeedWidthOffset
        dLightedSpeedSillOffset = JoineryI.LightSpeed_SillOffset
        dLightedSpeedHeadOffset = JoineryI.LightSpeed_HeadOffset
        'Get the correct segments to use for the dlo and spokes
        'The dloseglist is to get the correct dlo offset from the company
        'if the company requires the dlo seglist is from the glassseglist then a frame check is done.
        If istartcenterline = GP2.DivisionStartPointEnum.Based_From_DaylightOpening Then
            oDLOList = oglass.DOSegments
        ElseIf istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
            oDLOList = oglass.GlassSegments
        ElseIf istartcenterline = GP2.DivisionStartPointEnum.Based_From_OS_Frame Then
            If JoineryI.DivisionStartPoint = GP2.DivisionStartPointEnum.Based_From_Glass Then
                oDLOList = oglass.GlassSegments
            Else
                oDLOList = oglass.DOSegments
            End If
        End If
        Dim oSegmentList As New SegmentList

        '******************************Get Glass Segments for Joinery Type********************************************
        Select Case JoineryI.DivisionStartPoint
            Case GP2.DivisionStartPointEnum.Based_From_DaylightOpening : oSegmentList = oglass.DOSegments
            Case GP2.DivisionStartPointEnum.Based_From_OS_Frame : oSegmentList = oglass.DOSegments 'in this case orient needs to be relative to DO
            Case Else : oSegmentList = oglass.GlassSegments
        End Select
        ' Component segments come from the segment list picked for the joinery start point, with
        ' the shape and facing deciding how they are split.
        Dim GlsCompSegments() As GP2.CompSegment = GetCompSegments(oSegmentList, oglass.GlassShape, oglass.GlassFacing)

        Dim iComponentLengthCompany As New GP2.CompSettings
        ' The light-speed offsets are passed negated into the component settings that
        ' CalcCompLengths applies to the segment lengths.
        iComponentLengthCompany.HeadO = -dLightedSpeedHeadOffset
        iComponentLengthCompany.SideO = -dLightedSpeedWidthOffset
        iComponentLengthCompany.SillO = -dLightedSpeedSillOffset
        'THIS LINE SPRUNG UP THE COMPONENT SEGMENT LENGTHS
        GlsCompSegments = CalcCompLengths(GlsCompSegments, iComponentLengthCompany)

        'Get glass count and validate based on pattern type
        If lngGlsCount = 1 Then
            'Only one glass so set the none option to invisible.
            oglass.Questions("Grille Division Type").Answers("None").Visible = False
        Else
            'Now we know we have more than 1 glass so see if the current glass should get
            'the none option or allow it to stay there.
            blnShowNone = True
            ' The last pane in the collection may keep None only if a pane before it already has a
            ' type other than None. This means not every pane in a window can end up with no
            ' grille. Panes that are not last always keep None, and a single pane never gets it.
            If oglass.StartX = glass(glass.Count - 1).StartX And _
                oglass.StartY = glass(glass.Count - 1).StartY Then
                'Top right corner check for another glass with options and make the 
                'none option invisible
                blnShowNone = False
                For lngQCounter = 0 To glass.Count - 1
                    If oglass.StartX = glass(lngQCounter).StartX And oglass.StartY = glass(lngQCounter).StartY Then
                        Exit For
                    ElseIf glass(lngQCounter).Questions("Grille Division Type").CurrentStringValue <> "None" Then
                        blnShowNone = True
                        Exit For
                    End If
                Next
            End If
            oglass.Questions("Grille Division Type").Answers("None").Visible = blnShowNone
        End If

        'If the dov is none then set it to the first visible questions
        If oglass.Questions("Grille Division Type").Answers("None").Visible = False Then
            ' If None is hidden but still selected, the first visible answer is taken instead. If
            ' no answer is visible, None stays selected.
            If oglass.Questions("Grille Division Type").CurrentStringValue = "None" Then
                For Each oAnswer In oglass.Questions("Grille Division Type").Answers
                    If oAnswer.Visible = True Then
                        oglass.Questions("Grille Division Type").CurrentAnswer = oAnswer
                        'exit for in this case
                        Exit For
                    End If
                Next
            End If
        End If

        'If the oglass is the only glass in the window we don't need to validate the count
        'Set the extra text part of the pattern for the first glass then all other glasses 
        'take their information from the first glass
        If oglass.StartX = glass(0).StartX And _
            oglass.StartY = glass(0).StartY Then
            ' Descriptions are set for every pane only when the first pane is processed. The match
            ' is by position, not by reference. The first pane always gets its description marked
            ' changed, and the others only when their description is not empty.
            blnDescChanged = False
            For Each othergls In glass
                strMsg = GetGlassDescription(othergls, window.glass, window)
                'If the description changed, set it to that
                If Len(strMsg) > 0 Or lngGlassCount = 1 Then
                    blnDescChanged = True
                End If
                SetGlassQuestionDescriptions(othergls, strMsg, blnDescChanged)
                blnDescChanged = False
                strMsg = Nothing
                lngGlassCount = lngGlassCount + 1
            Next
        End If

        'first make the pattern visible so we can change the answers
        oglass.Questions("Grille Division Type").Visible = True
        ' Custom Specify Type is shown only for an exact "Custom Specify" value and only when the
        ' joinery allows it.
        If oglass.Questions("Grille Division Type").CurrentStringValue = "Custom Specify" Then
            If JoineryI.CustomSpecifyValid = True Then
                oglass.Questions("Custom Specify Type").Visible = True
            Else
                oglass.Questions("Custom Specify Type").Visible = False
            End If
        Else
            oglass.Questions("Custom Specify Type").Visible = False
        End If

        'Adjust the rules based on the option
        If oglass.Questions("Custom Specify Type").Visible = True Then
            ' These overrides change only the local start point and alignment used for the rest of
            ' this call. JoineryI keeps its own values, and several checks below still read it
            ' directly.
            Select Case oglass.Questions("Custom Specify Type").CurrentStringValue
                Case "CL Coordinates from Glass"
                    istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass
                    iBarAlign = GP2.DivisionType.CenterLine
                Case "CL Coordinates from OS Unit"
                    istartcenterline = GP2.DivisionStartPointEnum.Based_From_OS_Frame
                    iBarAlign = GP2.DivisionType.CenterLine
                Case "Daylight Opening"
                    istartcenterline = GP2.DivisionStartPointEnum.Based_From_DaylightOpening
                    iBarAlign = GP2.DivisionType.DaylightOpening
                Case Else
            End Select
        End If

        'Now we know the visibility of the pattern to none, we only need to set the
        'default once
        If istartcenterline = GP2.DivisionStartPointEnum.Based_From_OS_Frame Then
            ' Only the OS frame start point recalculates bar offsets from the window edges.
            ' blnSetDLO is passed on to SetDOSizeVisibility at the end.
            blnSetDLO = False
        Else
            blnSetDLO = True
        End If
        '***********************Check DLO min******************************
        If blnSetDLO = False Then
            'Set standard blnSetDLO for the rest of the function
            blnSetSpokes = False

            'this code will revise pattern bar centerlines and DLO's for
            'all glass in a frame if the DLO is below the minimum
            'the minimum DLO is determined by which ever is greater,
            'the grille min dlo, or the min light speed dlo.  To determine which is
            'the greater number, a field has been added in the joinery library
            'for the min light speed dlo.  (CL bars only !)
            dMoveDLO = oglass.Questions("Grille Bar Spacing").CurrentFloatValue
            ' With daylight-opening alignment the spacing is measured to the bar edge, so half a
            ' bar is removed. For example, spacing 3.0 and bar 0.75 give 2.625.
            If JoineryI.DivisionEndPoint = GP2.DivisionType.DaylightOpening Then
                dMoveDLO -= Grilleapp.BarThickness / 2
            End If

            'revise Vertical Movements
            If JoineryI.DivisionStartPoint = GP2.DivisionStartPointEnum.Based_From_Glass Then
                ' dglYdist holds the width and dglXdist holds the height here. Both the vertical
                ' and the horizontal steps below rely on that pairing.
                dMoveX = oglass.StartX
                dglYdist = oglass.Width
                dMoveY = oglass.StartY
                dglXdist = oglass.Height
            Else
                dMoveX = oglass.DOStartX
                dglYdist = oglass.DOWidth
                dMoveY = oglass.DOStartY
                dglXdist = oglass.DOHeight
            End If

            'Calculate the horizontal bar offset
            'i.e when you move the bars horizontaly to meet the sill offset
            'NOTE: If it falls off the outside of the frame the bars have to be moved
            'by the lightedspeedoffset from the oset specified in the excel file
            If (dMoveDLO - (dMoveY - window.StartY)) > 0 Then
                ' The spacing reaches past the gap between the window start and the pane start, so
                ' the horizontal DLO is the part left inside the pane, less the sill offset. For
                ' example, 4 - 1.5 - 0.25 = 2.25.
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = dMoveDLO - ((dMoveY) - (window.StartY))
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue -= JoineryI.LightSpeed_SillOffset
            ElseIf dMoveDLO - (window.StartY + window.Height - dMoveY - dglXdist) > 0 Then
                'Calculate the horizontal bar offset
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = dMoveDLO - (window.StartY + window.Height - dMoveY - dglXdist)
                ' The same case measured from the far window edge uses the head offset instead of
                ' the sill offset.
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue -= JoineryI.LightSpeed_HeadOffset
            ElseIf oglass.StartX = glass(0).StartX And _
                oglass.StartY = glass(0).StartY Then
                'set the first glass in the series
                'if this is the first glass base it on the closest side to the current zero glass dlo
                If dMoveY - window.StartY < window.StartY + window.Height - dMoveY - dglXdist Then
                    ' The first pane's spacing is rebuilt from the minimum DLO plus the gap to the
                    ' nearer window edge plus half a bar. For example, 2 + 1 + 0.375 = 3.375.
                    oglass.Questions("Grille Bar Spacing").CurrentFloatValue = dMinDLO + (dMoveY - window.StartY) + Grilleapp.BarThickness / 2
                Else
                    oglass.Questions("Grille Bar Spacing").CurrentFloatValue = dMinDLO + ((window.StartY + window.Height) - dMoveY - dglXdist) + Grilleapp.BarThickness / 2
                End If
                ' reset the old offset data so it can be recalculated
                dMoveDLO = oglass.Questions("Grille Bar Spacing").CurrentFloatValue - (Grilleapp.BarThickness / 2)
                'if it is the first glass set all the other dlo to the same as the first
                For lngQCounter = 1 To glass.Count - 1
                    ' Index 0 is this pane, so the loop copies the spacing to every other pane in
                    ' the window.
                    glass(lngQCounter).Questions("Grille Bar Spacing").CurrentFloatValue = oglass.Questions("Grille Bar Spacing").CurrentFloatValue
                Next lngQCounter
            Else
                'If it is not the first glass
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = glass(0).Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
                ' Other panes take the first pane's horizontal DLO and then subtract the sill
                ' offset again.
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue -= JoineryI.LightSpeed_SillOffset
            End If

            'revise Horizontal Movements

            'Calculate the vertical bar offset
            'i.e when you move the bars vertically to meet the width offset
            'NOTE: If it falls off the outside of the frame the bars have to be moved
            'by the lightedspeedoffset from the oset specified in the excel file
            If (dMoveDLO - (dMoveX - window.StartX)) > 0 Then
                ' Vertical bars use the width offset on both window sides.
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = dMoveDLO - ((dMoveX) - (window.StartX))
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue -= (JoineryI.LightSpeedWidthOffset)
            ElseIf (dMoveDLO - (window.StartX + window.Width - dMoveX - dglYdist) > 0) Then
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = dMoveDLO - (window.StartX + window.Width - dMoveX - dglYdist)
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue -= (JoineryI.LightSpeedWidthOffset)
            Else
                'this condition does not change the bar sizes from the blnSetHorDLO condition.
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
            End If
        End If
        ' The stored vertical DLO is converted to a clear opening before it is compared with the
        ' minimum. Glass-based starts remove the glass-to-DO inset less the width offset, and
        ' centre-line bars remove half a bar. For example, 3.0 - (0.5 - 0.125) - 0.375 = 2.25.
        dTempDLO = oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
        If istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
            dTempDLO = dTempDLO - ((oglass.DOStartX - oglass.StartX) - (JoineryI.LightSpeedWidthOffset))
        End If
        If iBarAlign = GP2.DivisionType.CenterLine Then
            dTempDLO = dTempDLO - (Grilleapp.BarThickness / 2)
        End If

        ' The shortfall is dMinDLO minus dTempDLO. For example, a minimum of 2 and a clear opening
        ' of 1.6 add 0.4 to the bar spacing when the start point is the OS frame. The stored DLO
        ' is then rebuilt from the minimum by adding back the conversions.
        If dTempDLO < dMinDLO Then
            'IF oglass was selected by user move all of the oglass dlo values automatically
            'else take the warning message that the dlo is to small
            '*************************redraw of the dlo expected ************************
            If blnSetDLO = False Then
                'move all of the oglass glass bar spacings then set the appropriate dlos to match
                'this will fix the redraw point
                'Add difference between minimum bar spacing and modified bar spacing to the original value
                oglass.Questions("Grille Bar Spacing").CurrentFloatValue = oglass.Questions("Grille Bar Spacing").CurrentFloatValue + (dMinDLO - dTempDLO)
                'If this is the first glass then set all of the oglass glass bar spacings to the same value
                If oglass.StartX = glass(0).StartX And _
                    oglass.StartY = glass(0).StartY Then
                    'Set all of the oglass glass bar spacings to the same value
                    For Each oGls In glass
                        oGls.Questions("Grille Bar Spacing").CurrentFloatValue = oglass.Questions("Grille Bar Spacing").CurrentFloatValue
                    Next
                End If
                ' The horizontal DLO is raised by the same shortfall so both directions keep the
                ' spacing they had relative to each other.
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue + (dMinDLO - dTempDLO)
            End If
            oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = dMinDLO
            If istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue += (oglass.DOStartX - oglass.StartX)
            End If
            If iBarAlign = GP2.DivisionType.CenterLine Then
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue += (Grilleapp.BarThickness / 2)
            End If
        ElseIf dTempDLO > dMaxDLO Then
            'Whether they clicked okay or not it should stay the same
        End If

        'Adjust the dlo from the dlo spacing to the bars
        dTempDLO = oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
        ' Same conversion as the vertical check, but it uses the sill offset and the vertical
        ' glass-to-DO inset.
        If istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
            dTempDLO = dTempDLO - ((oglass.DOStartY - oglass.StartY) - (JoineryI.LightSpeed_SillOffset))
        End If
        If iBarAlign = GP2.DivisionType.CenterLine Then
            dTempDLO = dTempDLO - (Grilleapp.BarThickness / 2)
        End If

        If dTempDLO < dMinDLO Then
            'IF oglass was selected by user move all of the oglass dlo values automatically
            'else take the warning message that the dlo is to small
            '*************************redraw of the dlo ************************
            If blnSetDLO = False Then
                'move all of the oglass glass bar spacings then set the appropriate dlos to match
                'this will fix the redraw point
                'Add the difference between the dlo and the minimum dlo to the values
                oglass.Questions("Grille Bar Spacing").CurrentFloatValue = oglass.Questions("Grille Bar Spacing").CurrentFloatValue + (dMinDLO - dTempDLO)
                ' A horizontal shortfall on the OS frame path is also added to the bar spacing and
                ' to the vertical DLO.
                oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue + (dMinDLO - dTempDLO)
            End If
            oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = dMinDLO
            If istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue += (oglass.DOStartY - oglass.StartY)
            End If
            If iBarAlign = GP2.DivisionType.CenterLine Then
                oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue += (Grilleapp.BarThickness / 2)
            End If
        ElseIf dTempDLO > dMaxDLO Then
            'whether they clicked okay or not it should stay the same
        End If

        'make them all show for now but set the correct default for the ones that have 3 centered choices
        oglass.Questions("Vertical Bars").Answers.ShowAllAnswers()
        oglass.Questions("Horizontal Bars").Answers.ShowAllAnswers()

        'If the pattern is Not Options
        'visibility for the Typical types bars and the center access
        If InStr(oglass.Questions("Grille Division Type").CurrentStringValue, "Typical", CompareMethod.Text) > 0 Then
            ' The match is case-insensitive and matches any value containing "Typical", so it also
            ' covers "Typical Perimeter". Standard bars are applied and both bar questions are
            ' locked.
            SetStandardOptions(oglass, iStdHorzBars, iStdVertBars, True)
            oQuestion = oglass.Questions("Vertical Bars")
            oQuestion.Visible = True
            oQuestion.Locked = True
            oQuestion = oglass.Questions("Horizontal Bars")
            oQuestion.Visible = True
            oQuestion.Locked = True

            'Get rid of unneeded spokes that are left visible
            If Not oglass.Questions("Number of Spokes") Is Nothing Then
                oglass.Questions("Number of Spokes").Locked = True
                oglass.Questions("Number of Spokes").Visible = False
            End If

            If Not oglass.Questions("Number Wide") Is Nothing Then
                oglass.Questions("Number Wide").Locked = True
            End If

            If Not oglass.Questions("Number High") Is Nothing Then
                oglass.Questions("Number High").Locked = True
            End If

            'Get rid of unneeded spokes
            oQuestion = oglass.Questions("Frank Lite Size")
            If Not IsNothing(oQuestion) Then
                oQuestion.Locked = True
            End If

            oQuestion = oglass.Questions("Full Vertical Bar")
            If Not IsNothing(oQuestion) Then
                oQuestion.Locked = True
            End If

            oQuestion = oglass.Questions("Full Horizontal Bar")
            If Not IsNothing(oQuestion) Then
                oQuestion.Locked = True
            End If
            'Use the call that gets all of the pertinent information about each pattern
            Try
                ' Questions returns Nothing for a missing question, and using it raises an
                ' exception. The empty Catch then skips the rest of this block.
                Select Case JoineryI.PatternType
                    'GetPatternJoineryType
                    Case GP2.PatternTypes.DblPrairie, GP2.PatternTypes.Frank, GP2.PatternTypes.Prairie
                        ' Prairie and Frank patterns hide the four ladder counts. Every other
                        ' pattern shows them locked.
                        blnLadderOK = False
                    Case Else
                        blnLadderOK = True
                        oglass.Questions("Ladder Count Head").Locked = blnLadderOK
                        oglass.Questions("Ladder Count Left").Locked = blnLadderOK
                        oglass.Questions("Ladder Count Right").Locked = blnLadderOK
                        oglass.Questions("Ladder Count Sill").Locked = blnLadderOK
                End Select

                oglass.Questions("Ladder Count Head").Visible = blnLadderOK
                oglass.Questions("Ladder Count Left").Visible = blnLadderOK
                oglass.Questions("Ladder Count Right").Visible = blnLadderOK
                oglass.Questions("Ladder Count Sill").Visible = blnLadderOK
            Catch
            End Try
            'If this is not the first glass then set the description to None
            'and do not allow use to change any of the questions.
            'This makes them show the default settings for the dov

            If blnCountEntered = False Then
                'Fix for the fact that you should be able to change the dovs for multiple glasses in a series!
                If JoineryI.LockMultiDLODivisionType = True Then
                    ' A pane after the first is locked only when the joinery asks for one division
                    ' type across several DLOs.
                    oglass.Questions("Grille Division Type").Locked = True
                End If
            End If
        Else
            'Actually look at the pattern joinery library information to determine
            'what answers to show and how to lock them
            Select Case UCase(oglass.Questions("Grille Division Type").CurrentStringValue)
                ' Only exact "Custom" and "None" values are handled. Other values such as "Custom
                ' Specify" keep their current bar visibility and locks.
                Case UCase("Custom")
                    oglass.Questions("Vertical Bars").Visible = True
                    oglass.Questions("Vertical Bars").Locked = False
                    oglass.Questions("Horizontal Bars").Visible = True
                    oglass.Questions("Horizontal Bars").Locked = False

                    If oglass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                        'This will override all of the visibility to none
                        If oglass.Questions("Horizontal Bars").CurrentStringValue = "None" Then
                            'Do not show None for the vertical bars if the horizontal bars is showing "Not None"
                            oglass.Questions("Vertical Bars").Answers("None").Visible = False
                            ' With horizontal bars at None, vertical None is hidden, so a Custom
                            ' pane always keeps at least one bar direction.
                            If oglass.Questions("Vertical Bars").CurrentStringValue = "None" Then
                                'Then find the first answer that is shown and set the current answer to it
                                For Each oAnswer In oglass.Questions("Vertical Bars").Answers
                                    If oAnswer.Visible = True Then
                                        oglass.Questions("Vertical Bars").CurrentAnswer = oAnswer
                                        Exit For
                                    End If
                                Next oAnswer
                            End If
                        End If
                    End If
                    'Parms should equal false if there is other information than none
                    If Not oglass.Questions("Number of Spokes") Is Nothing Then
                        oglass.Questions("Number of Spokes").Locked = False
                    End If

                    If Not oglass.Questions("Number Wide") Is Nothing Then
                        oglass.Questions("Number Wide").Locked = False
                    End If

                    If Not oglass.Questions("Number High") Is Nothing Then
                        oglass.Questions("Number High").Locked = False
                    End If

                    'Get rid of unneeded spokes
                    oQuestion = oglass.Questions("Frank Lite Size")
                    If Not IsNothing(oQuestion) Then
                        oQuestion.Locked = False
                    End If

                    oQuestion = oglass.Questions("Full Vertical Bar")
                    If Not IsNothing(oQuestion) Then
                        oQuestion.Locked = False
                    End If

                    oQuestion = oglass.Questions("Full Horizontal Bar")
                    If Not IsNothing(oQuestion) Then
                        oQuestion.Locked = False
                    End If
                    'based on division start point 
                    'level & plumb center line selections are made relative to the glass (not the do)
                    'level & plumb can only be made relative to frame outside edges
                    'everything else is relative to DO

                    'Use the call that gets all of the pertinent information about each pattern
                    Try
                        Select Case JoineryI.PatternType
                            'GetPatternJoineryType
                            Case GP2.PatternTypes.DblPrairie, GP2.PatternTypes.Frank, GP2.PatternTypes.Prairie
                                ' Custom unlocks the ladder counts for every pattern that is not
                                ' Prairie or Frank.
                                blnLadderLock = False
                            Case Else
                                blnLadderLock = False
                                oglass.Questions("Ladder Count Head").Locked = blnLadderLock
                                oglass.Questions("Ladder Count Left").Locked = blnLadderLock
                                oglass.Questions("Ladder Count Right").Locked = blnLadderLock
                                oglass.Questions("Ladder Count Sill").Locked = blnLadderLock
                        End Select
                    Catch
                    End Try
                Case UCase("None")
                    oglass.Questions("Vertical Bars").Visible = False
                    ' None hides both bar questions and forces their answers to None.
                    oglass.Questions("Vertical Bars").CurrentAnswer = oglass.Questions("Vertical Bars").Answers("None")
                    oglass.Questions("Horizontal Bars").Visible = False
                    oglass.Questions("Horizontal Bars").CurrentAnswer = oglass.Questions("Horizontal Bars").Answers("None")
                Case Else
            End Select
        End If

        strVB = oglass.Questions("Vertical Bars").CurrentStringValue
        strHB = oglass.Questions("Horizontal Bars").CurrentStringValue

        'Make them all invisible for now so we can increment the counter to make it easier
        'to show the ones we want.
        Try
            ' Ladder counts are hidden and their answers reset here so the ladder block below only
            ' needs to show the counters that apply. A missing question ends this block through
            ' the empty Catch.
            oglass.Questions("Ladder Count").Visible = False
            oglass.Questions("Ladder Count Head").Visible = False
            oglass.Questions("Ladder Count Head").ShowAllAnswers()
            oglass.Questions("Ladder Count Left").Visible = False
            oglass.Questions("Ladder Count Left").ShowAllAnswers()
            oglass.Questions("Ladder Count Right").Visible = False
            oglass.Questions("Ladder Count Right").ShowAllAnswers()
            oglass.Questions("Ladder Count Sill").Visible = False
            oglass.Questions("Ladder Count Sill").ShowAllAnswers()
        Catch
        End Try
        'pick the Ladder counts based on what the company wanted
        Select Case JoineryI.PatternType
            'GetPatternJoineryType
            Case GP2.PatternTypes.Ladder
                Try
                    oglass.Questions("Ladder Count").Visible = False
                    'Based on the ladder type determine which counters to show
                    If InStr(strHB, "Top", CompareMethod.Binary) > 0 Then
                        ' The match is case-sensitive, so "Top Only" and "Top & Bottom" both show
                        ' the head count. Zero is hidden so a shown counter has at least one rung.
                        oQuestion = oglass.Questions("Ladder Count Head")
                        If Not IsNothing(oQuestion) Then
                            oQuestion.Visible = True
                            oQuestion.Answers("0").Visible = False
                        End If
                    End If
                    If InStr(strHB, "Bottom", CompareMethod.Binary) > 0 Or _
                        InStr(strHB, "Center", CompareMethod.Binary) > 0 Then
                        oQuestion = oglass.Questions("Ladder Count Sill")
                        If Not IsNothing(oQuestion) Then
                            oQuestion.Visible = True
                            oQuestion.Answers("0").Visible = False
                            ' The display name is reset to the backend name first because the
                            ' centre rename persists on the question between calls.
                            oQuestion.DisplayName = oQuestion.BackendName
                            If InStr(strHB, "Center", CompareMethod.Binary) > 0 Then
                                oQuestion.DisplayName = "Center Horizontal Bar Count"
                            End If
                        End If
                    End If
                    If InStr(strVB, "Left", CompareMethod.Binary) > 0 Or _
                        InStr(strVB, "Center", CompareMethod.Binary) > 0 Then
                        oQuestion = oglass.Questions("Ladder Count Left")
                        If Not IsNothing(oQuestion) Then
                            oQuestion.Visible = True
                            oQuestion.Answers("0").Visible = False
                            oQuestion.DisplayName = oQuestion.BackendName
                            If InStr(strVB, "Center", CompareMethod.Binary) > 0 Then
                                oQuestion.DisplayName = "Center Vertical Bar Count"
                            End If
                        End If
                    End If

                    If InStr(strVB, "Right", CompareMethod.Binary) > 0 Then
                        oQuestion = oglass.Questions("Ladder Count Right")
                        If Not IsNothing(oQuestion) Then
                            oQuestion.Visible = True
                            oQuestion.Answers("0").Visible = False
                        End If
                    End If

                    ' Quarter circle, circle and triangle glass lock the left and right counts and
                    ' copy the head count into them by backend name. If no answer with that name
                    ' exists, the side keeps its value.
                    Select Case oglass.GlassShape
                        Case WindowTypes.h_QuarterCircle, WindowTypes.h_Circle, WindowTypes.h_Triangle
                            Dim oQuestionSource As Question = oglass.Questions("Ladder Count Head")
                            If Not IsNothing(oQuestionSource) Then
                                oQuestion = oglass.Questions("Ladder Count Left")
                                If Not IsNothing(oQuestion) Then
                                    oQuestion.Locked = True
                                    If Not IsNothing(oQuestion.Answers(oQuestionSource.CurrentAnswer.BackendName)) Then
                                        oQuestion.CurrentAnswer = oQuestion.Answers(oQuestionSource.CurrentAnswer.BackendName)
                                    End If
                                End If
                                oQuestion = oglass.Questions("Ladder Count Right")
                                If Not IsNothing(oQuestion) Then
                                    oQuestion.Locked = True
                                    If Not IsNothing(oQuestion.Answers(oQuestionSource.CurrentAnswer.BackendName)) Then
                                        oQuestion.CurrentAnswer = oQuestion.Answers(oQuestionSource.CurrentAnswer.BackendName)
                                    End If
                                End If
                            End If
                        Case WindowTypes.h_HalfCircle
                            'Copy the head count to the side that the glass faces
                            oHeadQuestion = oglass.Questions("Ladder Count Head")
                            If Not IsNothing(oHeadQuestion) Then
                                ' Only left and right window facings pick a side. For any other
                                ' facing oSideQuestion stays Nothing and no copy is made.
                                Select Case window.Facing
                                    Case FacingTypes.Left
                                        oSideQuestion = oglass.Questions("Ladder Count Left")
                                    Case FacingTypes.Right
                                        oSideQuestion = oglass.Questions("Ladder Count Right")
                                End Select
                                If Not IsNothing(oSideQuestion) Then
                                    oSideQuestion.Locked = True
                                    If Not IsNothing(oSideQuestion.Answers(oHeadQuestion.CurrentAnswer.BackendName)) Then
                                        oSideQuestion.CurrentAnswer = oSideQuestion.Answers(oHeadQuestion.CurrentAnswer.BackendName)
                                    End If
                                End If
                            End If
                    End Select
                Catch
                End Try
            Case GP2.PatternTypes.Prairie, GP2.PatternTypes.DblPrairie, GP2.PatternTypes.Frank
                Try
                    Select Case JoineryI.PatternType
                        ' Prairie and Frank get one ladder on every side, and Double Prairie gets
                        ' two.
                        Case GP2.PatternTypes.Prairie, GP2.PatternTypes.Frank : oglass.Questions("Ladder Count").CurrentFloatValue = 1
                        Case GP2.PatternTypes.DblPrairie : oglass.Questions("Ladder Count").CurrentFloatValue = 2
                    End Select
                    oglass.Questions("Ladder Count Head").CurrentFloatValue = oglass.Questions("Ladder Count").CurrentFloatValue
                    oglass.Questions("Ladder Count Left").CurrentFloatValue = oglass.Questions("Ladder Count").CurrentFloatValue
                    oglass.Questions("Ladder Count Right").CurrentFloatValue = oglass.Questions("Ladder Count").CurrentFloatValue
                    oglass.Questions("Ladder Count Sill").CurrentFloatValue = oglass.Questions("Ladder Count").CurrentFloatValue
                Catch
                End Try
        End Select

        'this sub is examining the size of the pane for getting maximum and minimum vertical/horizontal bar dlo and co-ord's
        If glass.Count > 0 Then JoineryI = GetPatternJoineryType(oglass)

        'Check each individual case and remove the visibility of any unwanted
        'When we get here we all know that the current name is good we just have to make sure
        'that we are looking at the correct answers.
        Select Case oglass.GlassShape
            ' These shapes have no straight sides for side bars, so all single- and two-sided
            ' vertical answers are hidden.
            Case WindowTypes.h_ArchCrown, WindowTypes.h_ArcTop, WindowTypes.h_Pentagon, WindowTypes.h_Gothic, _
                WindowTypes.h_Hexagon, WindowTypes.h_BowFront, WindowTypes.h_Circle, WindowTypes.h_Octagon, _
                WindowTypes.h_Diamond, WindowTypes.h_Peak, WindowTypes.h_Tombstone, WindowTypes.h_Sunburst
                oglass.Questions("Vertical Bars").Answers("Left & Right").Visible = False
                oglass.Questions("Vertical Bars").Answers("Left Only").Visible = False
                oglass.Questions("Vertical Bars").Answers("Right Only").Visible = False
            ' Shapes with one straight side hide Left & Right. The single-side answer for the
            ' facing side is also hidden, where an Around pane takes the window facing.
            Case WindowTypes.h_QuarterElipse, WindowTypes.h_Trapezoid, WindowTypes.h_ParallelTrapezoid, WindowTypes.h_HalfGothic, _
                WindowTypes.h_RightTriangle, WindowTypes.h_QuarterGothic
                oglass.Questions("Vertical Bars").Answers("Left & Right").Visible = False
                If oglass.GlassFacing = FacingTypes.Left Or (oglass.GlassFacing = FacingTypes.Around And window.Facing = FacingTypes.Left) Then
                    oglass.Questions("Vertical Bars").Answers("Left Only").Visible = False
                Else
                    oglass.Questions("Vertical Bars").Answers("Right Only").Visible = False
                End If
            ' With a top bar, quarter circle and triangle glass need both vertical bars, so the
            ' one-sided answers and None are hidden.
            Case WindowTypes.h_QuarterCircle, WindowTypes.h_Triangle
                If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top", CompareMethod.Binary) > 0 Then
                    oglass.Questions("Vertical Bars").Answers("Left Only").Visible = False
                    oglass.Questions("Vertical Bars").Answers("Right Only").Visible = False
                    oglass.Questions("Vertical Bars").Answers("None").Visible = False
                End If
            Case WindowTypes.h_HalfCircle
                If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top", CompareMethod.Binary) > 0 Then
                    ' With a top bar, half circle glass keeps only the vertical bar on its facing
                    ' side and loses None.
                    If oglass.GlassFacing = FacingTypes.Left Or (oglass.GlassFacing = FacingTypes.Around And window.Facing = FacingTypes.Left) Then
                        oglass.Questions("Vertical Bars").Answers("Right Only").Visible = False
                        oglass.Questions("Vertical Bars").Answers("None").Visible = False
                    ElseIf oglass.GlassFacing = FacingTypes.Right Or (oglass.GlassFacing = FacingTypes.Around And window.Facing = FacingTypes.Right) Then
                        oglass.Questions("Vertical Bars").Answers("Left Only").Visible = False
                        oglass.Questions("Vertical Bars").Answers("None").Visible = False
                    End If
                End If
        End Select

        ' Pass 0 checks the vertical bars against the width and pass 1 checks the horizontal bars
        ' against the height. Each pass uses the glass or DO size depending on the start point in
        ' effect.
        For lngQCounter = 0 To 1
            willFit = False
            If lngQCounter = 0 Then
                If istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
                    dSegLength = oglass.Width
                Else
                    dSegLength = oglass.DOWidth
                End If
                dBarDLO = oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
                ' For centre-line alignment, the stored bar DLO includes half a bar, so half a bar
                ' is removed to get the clear opening.
                If iBarAlign = GP2.DivisionType.CenterLine Then
                    dBarDLO = dBarDLO - (Grilleapp.BarThickness / 2)
                End If
                dMinCenter = JoineryI.MinCenterVerticalDLO

                'Set the vertical answer
                oQuestion = oglass.Questions("Vertical Bars")
                oAnswer = oQuestion.Answers("Left & Right")
            ElseIf lngQCounter = 1 Then
                If istartcenterline = GP2.DivisionStartPointEnum.Based_From_Glass Then
                    dSegLength = oglass.Height
                Else
                    dSegLength = oglass.DOHeight
                End If
                dBarDLO = oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
                If iBarAlign = GP2.DivisionType.CenterLine Then
                    dBarDLO = dBarDLO - (Grilleapp.BarThickness / 2)
                End If
                dMinCenter = JoineryI.MinCenterHorizontalDLO
                'Set the horizontal answer
                oQuestion = oglass.Questions("Horizontal Bars")
                oAnswer = oQuestion.Answers("Top & Bottom")
            End If

            If oAnswer.Visible = True Then
                'Handle the len check
                dSegLength = dSegLength - (2 * dBarDLO) - (2 * Grilleapp.BarThickness)
                ' Centered is hidden first and then shown again only by the joinery CenterValid
                ' rule. With Always, it is shown for every shape except a quarter circle that has
                ' a top bar.
                oOtherAnswer = oQuestion.Answers("Centered")
                'Could add code to turn off/on the centered bars in here when figuring out one versus the other
                oOtherAnswer.Visible = False
                'Make this check depend on the JoineryType Library
                If JoineryI.CenterValid = GP2.CenterValidTypes.Always Then
                    Select Case oglass.GlassShape
                        Case WindowTypes.h_QuarterCircle
                            If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top", CompareMethod.Binary) = 0 Then
                                oOtherAnswer.Visible = True
                            End If
                        Case Else
                            oOtherAnswer.Visible = True
                    End Select
                End If

                If dSegLength < dMinCenter Then
                    'If meets minimum length requirement make it visible
                    'The "Answers("Centered Interior")" needs to be changed
                    'based on the lookup table that can be set on a per company basis
                    If JoineryI.CenterValid = GP2.CenterValidTypes.Only_When_Both_are_Not Then
                        ' With Only_When_Both_are_Not, Centered becomes the replacement when the
                        ' two-sided answer does not fit.
                        oOtherAnswer.Visible = True
                    End If
                    'Make this answer invisible
                    oAnswer.Visible = False

                    If oQuestion.CurrentAnswer Is oAnswer Then
                        ' The selection moves to Centered even if Centered is hidden. The loop
                        ' further down replaces any hidden selection with the first visible
                        ' answer.
                        oQuestion.CurrentAnswer = oOtherAnswer
                        AddPatternLimitation(oglass, "Both bars not valid")
                    End If
                Else
                    'Need to check for overlap of the bars and the radiused segments
                    'Use the cases to pull out the ones that only pertain
                    'to that pattern which should make the process a little faster.
                    blnTest = False
                    ' The radius overlap test runs only on the horizontal pass, and only when the
                    ' joinery marks head/sill intersections as invalid. uHorValid and uVertValid
                    ' start False and are never cleared, so a conflict found on one segment stays
                    ' set for every later segment.
                    If JoineryI.HeadSillIntersectionInvalid = True And lngQCounter = 1 Then
                        'here we need to check the intersection
                        If Not IsNothing(GlsCompSegments) Then
                            For Each oComponentSegment In GlsCompSegments
                                If oComponentSegment.OSRadius > 0 And Not IsNothing(oComponentSegment.RadSeg) Then
                                    oSeg = oComponentSegment.RadSeg
                                    'This test is to see if the top center will run into the top radius
                                    Select Case oglass.GlassShape
                                        Case WindowTypes.h_Eyebrow
                                            'Find the x value for the OS Radius center related to the bars and calc for the relative x dist
                                            TempX = oSeg.CenterX
                                            TempY = oSeg.CenterY
                                            dYIntersect = TempX - dMoveX
                                            ' Eyebrow check: dYIntersect is the horizontal
                                            ' distance from the radius centre to the pane start.
                                            ' If the radius reduced by the bar DLO and one bar
                                            ' thickness does not reach past that distance, the
                                            ' offset arc never clears the bar, so both directions
                                            ' are flagged. For example, radius 20, DLO 3 and bar 1
                                            ' give 16, which fails when the centre is 16 or more
                                            ' away.
                                            If (oComponentSegment.OSRadius - dBarDLO - Grilleapp.BarThickness) ^ 2 <= dYIntersect ^ 2 Then
                                                blnTest = True
                                                uHorValid = True
                                                uVertValid = True
                                            Else
                                                ' This is the height of the inner arc above its
                                                ' centre at that x, and dBottomLength is the same
                                                ' height without the bar thickness. For example,
                                                ' with inner radius 16 and distance 10, the height
                                                ' is Sqrt(256 - 100) = 12.49.
                                                dTopLength = Math.Sqrt((oComponentSegment.OSRadius - dBarDLO - Grilleapp.BarThickness) ^ 2 - dYIntersect ^ 2)
                                                dBottomLength = Math.Sqrt((oComponentSegment.OSRadius - dBarDLO) ^ 2 - dYIntersect ^ 2)
                                                If dTopLength > 0 Then
                                                    'Lose the radius offset by finding the y-intercept
                                                    dTopLength = dTopLength - dMoveY
                                                    dTopLength = dTopLength + TempY
                                                    dBottomLength = dBottomLength - dMoveY
                                                    dBottomLength = dBottomLength + TempY
                                                End If
                                                If dTopLength < (dBarDLO + Grilleapp.BarThickness) Then
                                                    'Set the bool for the overlap value
                                                    blnTest = True
                                                    uHorValid = True
                                                End If
                                                If dBottomLength <= 0 Then uVertValid = True
                                            End If
                                        Case WindowTypes.h_HalfElipse
                                            'Find the x value for the OS Radius center related to the bars and calc for the relative x dist
                                            TempX = oSeg.CenterX
                                            TempY = oSeg.CenterY
                                            dYIntersect = TempX - dMoveX
                                            Select Case window.Facing
                                                ' For a right-facing window the distance is taken
                                                ' from the pane's far edge (start plus width)
                                                ' instead of its start, so the check runs against
                                                ' the side the curve falls on.
                                                Case FacingTypes.Right : dYIntersect = TempX - (dMoveX + dglYdist)
                                            End Select
                                            ' When the offset arc does not reach the bar, the
                                            ' radius centre must be at or above the pane start for
                                            ' the check below to apply. The required clearance
                                            ' grows by one DLO plus bar thickness when a bottom
                                            ' horizontal bar is present, because the measurement
                                            ' then starts at that bar.
                                            If Math.Abs(oComponentSegment.OSRadius - dBarDLO - Grilleapp.BarThickness) <= Math.Abs(dYIntersect) Then
                                                If TempY <= dMoveY Then
                                                    'Find the top length
                                                    dTopLength = TempY + _
                                                        Math.Sqrt((oComponentSegment.OSRadius - dBarDLO) ^ 2 - _
                                                        (dMoveX + dglYdist - dBarDLO - TempX) ^ 2)
                                                    'If there is a sill bar then the measurement is taken from the bottom of the top
                                                    'sill bar so we add the bar thickness to the horizontal dlo to account for bar thickness
                                                    If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Bottom", CompareMethod.Binary) > 0 Then
                                                        'Add the horizontal dlo to the vertical dlo to get the bar thickness to be taken account of
                                                        If dTopLength < (dMoveY + dBarDLO + Grilleapp.BarThickness + Grilleapp.MinDistance) Then
                                                            uVertValid = True
                                                        End If
                                                    Else
                                                        If dTopLength < (dMoveY + Grilleapp.MinDistance) Then
                                                            uVertValid = True
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Here the offset arc does reach the bar. Its height
                                                ' is shifted into pane coordinates the same way as
                                                ' for the eyebrow, and it is then compared with the
                                                ' DLO plus one bar thickness.
                                                dRightLength = Math.Sqrt((oComponentSegment.OSRadius - dBarDLO - Grilleapp.BarThickness) ^ 2 - dYIntersect ^ 2)
                                                If dRightLength > 0 Then
                                                    'Lose the radius offset
                                                    dRightLength = dRightLength - dMoveY
                                                    'This needs to be based on the end points for the segment instead of relative on its own
                                                    dRightLength = dRightLength + TempY
                                                End If
                                                If dRightLength < (dBarDLO + Grilleapp.BarThickness) Then
                                                    'Set the bool for the overlap value
                                                    blnTest = True
                                                    uHorValid = True
                                                End If
                                                If dRightLength <= 0 Then uVertValid = True
                                            End If
                                    End Select
                                    'Moved the turning off of the answers here.... tired and cant think really good!!!
                                    If uVertValid Then
                                        oglass.Questions("Vertical Bars").Answers("Left & Right").Visible = False
                                        ' And binds tighter than Or in VB, so Eyebrow glass always
                                        ' loses Left Only here, while Half Ellipse glass loses it
                                        ' only when the glass or the window faces left. The same
                                        ' grouping applies to Right Only on the next test.
                                        If oglass.GlassShape = WindowTypes.h_Eyebrow Or oglass.GlassShape = WindowTypes.h_HalfElipse And (oglass.GlassFacing = FacingTypes.Left Or window.Facing = FacingTypes.Left) Then
                                            oglass.Questions("Vertical Bars").Answers("Left Only").Visible = False
                                        End If
                                        If oglass.GlassShape = WindowTypes.h_Eyebrow Or oglass.GlassShape = WindowTypes.h_HalfElipse And (oglass.GlassFacing = FacingTypes.Right Or window.Facing = FacingTypes.Right) Then
                                            oglass.Questions("Vertical Bars").Answers("Right Only").Visible = False
                                        End If
                                    ElseIf uHorValid = True Then
                                        ' A horizontal conflict hides the two-sided horizontal
                                        ' answer and Bottom Only, leaving the remaining horizontal
                                        ' answers.
                                        oAnswer.Visible = False
                                        oglass.Questions("Horizontal Bars").Answers("Bottom Only").Visible = False
                                    End If
                                End If
                            Next oComponentSegment
                        End If
                    End If
                    ' When no overlap was found, the two-sided answer is shown again. A selection
                    ' of Centered that is now hidden moves back to it.
                    If blnTest = False Then
                        'Make this answer visible.
                        If JoineryI.CenterValid = GP2.CenterValidTypes.Only_When_Both_are_Not Then
                            oOtherAnswer.Visible = False
                        End If
                        oAnswer.Visible = True
                        If oOtherAnswer.Visible = False Then
                            If oQuestion.CurrentAnswer Is oOtherAnswer Then
                                oQuestion.CurrentAnswer = oAnswer
                            End If
                        End If
                    End If
                End If
            End If
            oQuestion = Nothing
            oAnswer = Nothing
        Next lngQCounter

        '****************************************************************************************************************************************************
        '****************************************************************************************************************************************************
        '****************************************************************************************************************************************************

        'Change the description if need be
        oQuestion = oglass.Questions("Grille Division Type")
        oQuestion.Answers("Typical").Visible = True
        ' Typical is hidden when Typical Perimeter is offered and either two-sided bar answer
        ' failed its checks. Every pane in the window is then moved from Typical to Typical
        ' Perimeter together.
        If oQuestion.Answers("Typical Perimeter").Visible = True Then
            If oglass.Questions("Horizontal Bars").Answers("Top & Bottom").Visible = False _
                Or oglass.Questions("Vertical Bars").Answers("Left & Right").Visible = False Then
                oQuestion.Answers("Typical").Visible = False
                If oQuestion.CurrentStringValue = "Typical" Then
                    For Each othergls In glass
                        'change all glass within the window at once just to be sure
                        othergls.Questions("Grille Division Type").CurrentAnswer = _
                            othergls.Questions("Grille Division Type").Answers("Typical Perimeter")
                        SetStandardOptions(othergls, iStdHorzBars, iStdVertBars, True)
                    Next
                End If
            End If
        End If

        '***************************** HACK ********************************
        'This is for the rectangles that have a centered bar on the horizontal answer
        'that does not show correctly "Centered"
        If Not (oglass.GlassShape = WindowTypes.h_Rectangle Or oglass.GlassShape = WindowTypes.h_Elipse) Then
            ' A horizontal Centered answer is kept only for rectangle and ellipse glass.
            oglass.Questions("Horizontal Bars").Answers("Centered").Visible = False
        Else
            'Make them invisible if neither has both of them showing
            If (Not oglass.Questions("Horizontal Bars").Answers("Top Only").Visible _
                Or Not oglass.Questions("Horizontal Bars").Answers("Bottom Only").Visible) _
                And Not oglass.Questions("Horizontal Bars").Answers("Top & Bottom").Visible Then
                ' Centered is hidden when Top & Bottom is hidden and at least one of the
                ' single-side answers is hidden too.
                oglass.Questions("Horizontal Bars").Answers("Centered").Visible = False
            End If
        End If
        If (Not oglass.Questions("Vertical Bars").Answers("Left Only").Visible _
            Or Not oglass.Questions("Vertical Bars").Answers("Right Only").Visible) _
            And Not oglass.Questions("Vertical Bars").Answers("Left & Right").Visible Then
            oglass.Questions("Vertical Bars").Answers("Centered").Visible = False
        End If

        'Handle the currentanswer showing the correct thing
        Select Case oglass.GlassShape
            Case WindowTypes.h_QuarterCircle, WindowTypes.h_Triangle
                ' With a top bar, quarter circle and triangle glass cannot drop to Bottom Only or
                ' None.
                If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top", CompareMethod.Binary) > 0 Then
                    oglass.Questions("Horizontal Bars").Answers("Bottom Only").Visible = False
                    oglass.Questions("Horizontal Bars").Answers("None").Visible = False
                End If
            Case WindowTypes.h_Gothic, WindowTypes.h_BowFront
                ' Gothic and Bow Front glass cannot have bottom bars or no horizontal bar.
                oglass.Questions("Horizontal Bars").Answers("Top & Bottom").Visible = False
                oglass.Questions("Horizontal Bars").Answers("Bottom Only").Visible = False
                oglass.Questions("Horizontal Bars").Answers("None").Visible = False
        End Select

        'Handle the none cases and set the current answer to the first visible answer
        'non-ladder bars
        For lngQCounter = 0 To 1
            If lngQCounter = 0 Then
                oQuestion = oglass.Questions("Vertical Bars")
            Else
                oQuestion = oglass.Questions("Horizontal Bars")
            End If
            For Each oAnswer In oQuestion.Answers
                If oAnswer.StringValue = oQuestion.CurrentStringValue Then
                    If oAnswer.Visible = False Then
                        For Each oOtherAnswer In oQuestion.Answers
                            If oOtherAnswer.Visible = True And oOtherAnswer.BackendName <> "Centered" Then
                                oQuestion.CurrentAnswer = oOtherAnswer
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Next

        oQuestion = oglass.Questions("Number Wide")
        If Not IsNothing(oQuestion) Then
            oQuestion.DisplayName = "Number of Support Bars Wide"
            oQuestion.Visible = False
            If JoineryI.SupportBarsValid = GP2.SupportBarsValid.MidBarSupport Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.StubSupports _
                Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.FullSupports Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then
                Select Case JoineryI.SupportBarPurpose
                    Case GP2.SupportBarOrientations.AllComponents, GP2.SupportBarOrientations.Headonly, GP2.SupportBarOrientations.SillOnly, _
                        GP2.SupportBarOrientations.HorizontalComponentsOnly, GP2.SupportBarOrientations.SillAndSides
                        oQuestion.Visible = True
                        Select Case JoineryI.SupportBarsValid
                            Case GP2.SupportBarsValid.None, GP2.SupportBarsValid.StubSupports, GP2.SupportBarsValid.OptionalSupports, GP2.SupportBarsValid.MidBarSupport
                                ' The support-bar limit comes from the DO width and the grille
                                ' minimum distance. Only answers up to GetMaxNum minus one remain
                                ' visible.
                                dMoveDLO = oglass.DOWidth

                                'check the maximum number of bars that can be drawn within dlo of the glass
                                'it first calculates the max radius distance visible to a bar along the target glass shape
                                MinRadiusDistance = GetMaxNum(dMoveDLO, Grilleapp.MinDistance) - 1
                                Select Case oglass.GlassShape
                                    ' Circle and triangle glass with no bottom bar allow no width
                                    ' support bars. The "bottom" match here is case-insensitive.
                                    Case WindowTypes.h_Circle, WindowTypes.h_Triangle
                                        If InStr(strHB, "bottom", CompareMethod.Text) = 0 Then
                                            MinRadiusDistance = 0
                                        End If
                                End Select

                                For Each oAnswer In oQuestion.Answers
                                    oAnswer.Visible = False
                                    If oAnswer.FloatValue <= MinRadiusDistance Then
                                        'this code checks for the visibility of the particular number of midbar supports as per the max number of bars that can be drawn within DLO
                                        oAnswer.Visible = True
                                    End If
                                Next oAnswer

                            Case Else
                                ' Other support types offer only 0 or 1.
                                oQuestion.HideAllAnswers()
                                oQuestion.Answers("0").Visible = True
                                oQuestion.Answers("1").Visible = True
                        End Select
                    Case Else
                End Select
            End If
            'if it is checked :- allow people to override the defalt for that shape/type
            If JoineryI.PatternType = GP2.PatternTypes.Frank AndAlso JoineryI.FrankSettings.AllowExtraVerticalBars = True Then
                oQuestion.DisplayName = oQuestion.BackendName
                oQuestion.Visible = True
            Else
                ValidateCurrentAnswer(oQuestion)
            End If
        End If

        'make sure the horizontal bars are displayed as having on support bar
        oQuestion = oglass.Questions("Number High")
        If Not IsNothing(oQuestion) Then
            oQuestion.DisplayName = "Number of Support Bars High"
            oQuestion.Visible = False

            '# Of SPRK Support Bars to Display/Hide/Set Default for Horizontal Bars
            If JoineryI.SupportBarsValid = GP2.SupportBarsValid.MidBarSupport Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.StubSupports _
                Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.FullSupports Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then
                Select Case JoineryI.SupportBarPurpose
                    Case GP2.SupportBarOrientations.AllComponents, GP2.SupportBarOrientations.VerticalComponentsOnly, GP2.SupportBarOrientations.SillAndSides
                        'ewww this is getting ugly but this will allow us to set the visibility of the nuymber of spokes
                        'and not change its answer back to zero instead of forcing a zero just fudge that there is something
                        'there so the system does not choke.
                        '**********************************************************************
                        'if the window if a circle or rectangle or prairie ladder then we need to show the high value as well
                        Select Case oglass.GlassShape
                            'We really need to lookup the visibility for the vertical and horizon bars and getthose turned on or off
                            Case WindowTypes.h_Rectangle, WindowTypes.h_Trapezoid, WindowTypes.h_HalfCircle, WindowTypes.h_Eyebrow, WindowTypes.h_HalfElipse, _
                                WindowTypes.h_ParallelTrapezoid, WindowTypes.h_HalfGothic, WindowTypes.h_HalfArcTop
                                ' Height support bars are shown whenever a vertical answer
                                ' contains Left or Right, which covers Left & Right, Left Only and
                                ' Right Only.
                                If Not IsNothing(oglass.Questions("Vertical Bars")) Then
                                    If InStr(oglass.Questions("Vertical Bars").CurrentStringValue, "Left", CompareMethod.Binary) > 0 Or _
                                        InStr(oglass.Questions("Vertical Bars").CurrentStringValue, "Right", CompareMethod.Binary) > 0 Then
                                        oQuestion.Visible = True
                                    End If
                                End If
                            Case Else
                                'need to do the same for vertical barsas well 
                                If Not IsNothing(oglass.Questions("Vertical Bars")) Then
                                    If InStr(oglass.Questions("Vertical Bars").CurrentStringValue, "Left", CompareMethod.Binary) > 0 Or _
                                        InStr(oglass.Questions("Vertical Bars").CurrentStringValue, "Right", CompareMethod.Binary) > 0 Then
                                        oQuestion.Visible = True
                                    End If
                                End If
                        End Select

                        If JoineryI.SupportBarsValid <> GP2.SupportBarsValid.None Then
                            dMoveDLO = oglass.DOHeight
                            ' The answer limit uses the DO height the same way the width limit
                            ' uses the DO width.
                            MinRadiusDistance = GetMaxNum(dMoveDLO, Grilleapp.MinDistance) - 1
                            For Each oAnswer In oQuestion.Answers
                                oAnswer.Visible = False
                                If oAnswer.FloatValue <= MinRadiusDistance Then oAnswer.Visible = True
                            Next
                        End If
                    Case Else
                End Select
            End If
            ValidateCurrentAnswer(oQuestion)
        End If

        '# Of SPKR Spokes to Display/Hide/Set Default
        If Not oglass.Questions("Number of Spokes") Is Nothing Then
            oglass.Questions("Number of Spokes").Visible = False
            'Assign the maxs and mins 
            If JoineryI.SpokeOptions = GP2.SpokeOptionsEnum.NA Then
                ' Patterns with no spoke options are forced to zero spokes.
                oglass.Questions("Number of Spokes").CurrentAnswer = oglass.Questions("Number of Spokes").Answers("0")
            Else
                'Get Rid Of Problem For quarters
                Select Case oglass.GlassShape
                    Case WindowTypes.h_ArcTop, WindowTypes.h_Trapezoid, WindowTypes.h_QuarterCircle, WindowTypes.h_HalfCircle, WindowTypes.h_Eyebrow, _
                        WindowTypes.h_HalfElipse, WindowTypes.h_Pentagon, WindowTypes.h_ParallelTrapezoid, WindowTypes.h_Gothic, WindowTypes.h_BowFront
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top", CompareMethod.Binary) > 0 Then
                            ' Single-spoke joinery forces one spoke and keeps the question hidden.
                            If JoineryI.SpokeOptions = GP2.SpokeOptionsEnum.Draw1Spoke Then
                                oglass.Questions("Number of Spokes").CurrentAnswer = oglass.Questions("Number of Spokes").Answers("1")
                            Else
                                oglass.Questions("Number of Spokes").Visible = True
                                Select Case oglass.GlassShape
                                    ' Of the shapes that reach here, Arc Top, Quarter Circle,
                                    ' Eyebrow, Pentagon, Gothic and Bow Front allow up to 8
                                    ' spokes. Trapezoid, Half Circle, Half Ellipse and Parallel
                                    ' Trapezoid allow up to 3.
                                    Case WindowTypes.h_ArcTop, WindowTypes.h_QuarterCircle, WindowTypes.h_Eyebrow, WindowTypes.h_Pentagon, WindowTypes.h_Gothic, _
                                        WindowTypes.h_Hexagon, WindowTypes.h_HalfEyebrow, WindowTypes.h_BowFront, WindowTypes.h_Circle, WindowTypes.h_Triangle
                                        iParameterHigh = 8
                                    Case Else
                                        iParameterHigh = 3
                                End Select

                                If JoineryI.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then
                                    If Not IsNothing(oglass.Questions("Support Bars")) Then
                                        If oglass.Questions("Support Bars").Visible = True Then
                                            If oglass.Questions("Support Bars").CurrentAnswer.BackendName = "Full Supports" Then
                                                ' Choosing Full Supports on a visible Support Bars
                                                ' question limits the spokes to zero.
                                                iParameterHigh = 0
                                            End If
                                        End If
                                    End If
                                End If

                                For Each oAnswer In oglass.Questions("Number of Spokes").Answers
                                    If oAnswer.FloatValue <= iParameterHigh Then
                                        oAnswer.Visible = True
                                        'put an extra check in here to see what the shape is and what the price is
                                        Select Case oglass.GlassShape
                                            Case WindowTypes.h_Hexagon, WindowTypes.h_HalfEyebrow, WindowTypes.h_HalfGothic, WindowTypes.h_HalfArcTop
                                                'Need to allow  4, 6, & 8 if we have no support bars
                                            Case WindowTypes.h_Gothic, WindowTypes.h_BowFront
                                                ' Gothic and Bow Front keep only 4, 6 or 8 spokes
                                                ' within the limit.
                                                Select Case oAnswer.FloatValue
                                                    Case 4, 6, 8
                                                    Case Else
                                                        oAnswer.Visible = False
                                                End Select
                                            Case Else
                                        End Select
                                    Else
                                        oAnswer.Visible = False
                                    End If
                                Next
                                GetCompanyMaximums(oglass) 'the validate makes sure the value cannot be greater than the max value
                                ValidateCurrentAnswer(oglass.Questions("Number of Spokes"))
                            End If
                        End If
                    Case Else
                        ' Shapes not listed, or listed shapes without a top bar, are forced to
                        ' zero spokes.
                        oglass.Questions("Number of Spokes").CurrentAnswer = oglass.Questions("Number of Spokes").Answers("0")
                End Select
            End If
        End If

        If JoineryI.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then
            oQuestion = oglass.Questions("Support Bars")
            If Not IsNothing(oQuestion) Then
                ' The window type decides this, not the glass shape. In quarter circle, half
                ' circle and triangle windows, Support Bars is open unless the division type is
                ' Typical.
                Select Case window.WindowType
                    Case WindowTypes.h_QuarterCircle, WindowTypes.h_HalfCircle, WindowTypes.h_Triangle
                        If oglass.Questions("Grille Division Type").CurrentAnswer.StringValue <> "Typical" Then
                            oQuestion.Locked = False
                            oQuestion.Visible = True
                            oQuestion.ShowAllAnswers()
                        Else
                            oQuestion.Locked = True
                            oQuestion.Visible = False
                        End If
                    Case Else
                        If oglass.Questions("Grille Division Type").CurrentAnswer.StringValue <> "Typical" Then
                            ' In other windows, Support Bars is shown only when some width or
                            ' height support bars are chosen. A Typical pane keeps its current
                            ' state.
                            If oglass.Questions("Number Wide").CurrentFloatValue > 0 Or oglass.Questions("Number High").CurrentFloatValue > 0 Then
                                oQuestion.Locked = False
                                oQuestion.Visible = True
                                oQuestion.ShowAllAnswers()
                            Else
                                oQuestion.Locked = True
                                oQuestion.Visible = False
                            End If
                        End If
                End Select
            End If
        End If

        'Make sure the correct frank question is visible
        oQuestion = oglass.Questions("Full Horizontal Bar")
        If Not IsNothing(oQuestion) Then
            oQuestion.Visible = False
            If JoineryI.PatternType = GP2.PatternTypes.Frank Then
                ' Frank Lite Pattern 12 never shows the full horizontal bar option.
                If JoineryI.FrankSettings.StandardFrankType <> GP2.FLWType.LitePattern12 Then
                    oQuestion.Visible = True
                End If
            End If
        End If

        'Frank Lite Sizing Questions
        oQuestion = oglass.Questions("Full Vertical Bar")
        If Not IsNothing(oQuestion) Then
            oQuestion.Visible = False
            If JoineryI.PatternType = GP2.PatternTypes.Frank Then
                'Some of these patterns have a bar on the interior to make them work for the design
                Select Case JoineryI.FrankSettings.StandardFrankType
                    ' Lite Pattern 14 always has the interior vertical bar, so the answer is
                    ' forced to Yes and the question stays hidden.
                    Case GP2.FLWType.LitePattern14
                        oQuestion.CurrentAnswer = oQuestion.Answers("Yes")
                    Case GP2.FLWType.LitePattern12
                    Case Else
                        oQuestion.Visible = True
                End Select
            End If
        End If

        oQuestion = oglass.Questions("Frank Lite Size")
        If Not IsNothing(oQuestion) Then
            oQuestion.Visible = False
            If JoineryI.PatternType = GP2.PatternTypes.Frank Then
                'Some of these patterns have a bar on the interior to make them work for the design
                Select Case JoineryI.FrankSettings.StandardFrankType
                    Case GP2.FLWType.LitePattern12
                    Case Else
                        ' Frank lite size is shown only when the Frank settings allow it, and
                        ' never for Lite Pattern 12.
                        If JoineryI.FrankSettings.FrankSizeVisible Then oQuestion.Visible = True
                End Select
            End If
        End If
        oQuestion = oglass.Questions("Frank Lite Style")
        If Not IsNothing(oQuestion) Then
            oQuestion.Visible = False
            If JoineryI.PatternType = GP2.PatternTypes.Frank Then
                'Allow the options to show if we need to show them
                If JoineryI.FrankSettings.ShowFrankType = True Then
                    oQuestion.Visible = True
                End If
            End If
        End If

        If JoineryI.PatternType = GP2.PatternTypes.Frank _
            AndAlso oglass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
            oQuestion = oglass.Questions("Vertical Bars")
            If Not IsNothing(oQuestion) Then
                'Turn off the unneeded answers and lock the question
                oQuestion.Answers("Left Only").Visible = False
                oQuestion.Answers("Right Only").Visible = False
                oQuestion.Answers("Centered").Visible = False
                oQuestion.Answers("None").Visible = False
                oQuestion.Locked = True
            End If

            oQuestion = oglass.Questions("Horizontal Bars")
            If Not IsNothing(oQuestion) Then
                'Set their current answer and turn off the unneeded answers
                Select Case JoineryI.FrankSettings.StandardFrankType
                    Case GP2.FLWType.Custom
                    Case Else
                        ' Custom Frank designs keep Top Only. Every other Frank type keeps only
                        ' Top & Bottom.
                        oQuestion.Answers("Top Only").Visible = False
                End Select
                'I don't think we need these options
                oQuestion.Answers("Bottom Only").Visible = False
                oQuestion.Answers("Centered").Visible = False
                oQuestion.Answers("None").Visible = False
            End If
            'Now lock the current price down so the user 
            'does not change it and breaks the design.
            Select Case JoineryI.FrankSettings.StandardFrankType
                Case GP2.FLWType.Custom
                Case Else
                    ' oQuestion still refers to Horizontal Bars here, so this locks the horizontal
                    ' choice for non-custom Frank designs.
                    oQuestion.Locked = True

            End Select
        End If

        blnNoneOK = False
        ' The closing calls run after all visibility changes so their checks see the final answer
        ' set.
        SetBringThroughVisibility(oglass, JoineryI.AllDOsSame)
        SetDOSizeVisibility(blnSetDLO)
        SetAnswerVisibility(oglass)
        ' Current answers are validated last, after every rule above has hidden or shown answers.
        ValidateCurrentAnswers(oglass)
    End Sub


#End Region
End Class
