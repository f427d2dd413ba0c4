Imports ZALDETIA.CommonLibrary.LanguageDictionaryHelper
Imports System.Math

#Region "GrillePattern"
Partial Public Class GP15
    Inherits clsGrillePattern

#Region "Private methods"

    ''' <summary>
    ''' This sets and locks the bring-through, number wide/high and radius bar questions so they
    ''' match earlier panes.
    ''' </summary>
    Private Sub SetBringThroughVisibility(ByVal oGlass As Glass)
        Dim bBringThroughHDivs As Boolean, bBringThroughVDivs As Boolean
        Dim eFacing As FacingTypes, eShape As WindowTypes
        Dim bMatchesPrevious As Boolean, bVHubSizesMatchHorizDivision As Boolean
        Dim bMatchesPreviousH As Boolean, bMatchesPreviousV As Boolean
        Dim bMatchesPreviousAbove As Boolean, bMatchesPreviousBelow As Boolean
        Dim bHHubSizesMatchVertDivision As Boolean
        Dim bMultiPanelWindow As Boolean, bHumanBeingPicks As Boolean, bHumanBeingPicksWide As Boolean, bHumanBeingPicksRadius As Boolean
        Dim bSetRadiusBars As Boolean
        Dim oHBars As GrilleBarList, oVBars As GrilleBarList
        Dim eHorizontalHub As HubType, eVerticalHub As HubType
        Dim nPreviousRadiusBars As Integer, nPreviousWideHubs As Integer
        Dim nPreviousRadiusBarsH As Integer, nPreviousRadiusBarsV As Integer
        Dim nPreviousWideHubsH As Integer, nPreviousWideHubsV As Integer
        Dim iHubs As Integer
        Dim bIsGrillePattern As Boolean

        GetGlassShape(oGlass, eShape, eFacing)
        Dim oJoineryType As JoineryInfo = GetJoineryTypeForPattern(oGlass)
        Dim nBarThickness As Single = Grilleapp.BarThickness
        Dim oAns As Answer, oQuestion As Question, oSubGrilleBar As GrilleBar, oQ2 As Question
        Dim oPrevious As GrilleBarList, oPreviousV As GrilleBarList, nPreviousBars As Integer
        bIsGrillePattern = False
        ' An exact "Typical" leaves bIsGrillePattern False, so bars are never brought through.
        ' Only a longer value containing "Typical" sets it True.
        If oGlass.Questions("Grille Division Type").CurrentStringValue = "Typical" Then
        ElseIf InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            bIsGrillePattern = True
        ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then
            bHumanBeingPicks = True
        End If
        ' For any other BringThroughOption both flags stay False.
        Select Case oJoineryType.BringThroughOption
            Case BringThroughOptions.MustMatch
                bBringThroughVDivs = bIsGrillePattern
                bBringThroughHDivs = bIsGrillePattern
            Case BringThroughOptions.HorizontalVaries
                bBringThroughHDivs = bIsGrillePattern
                bBringThroughVDivs = False
            Case BringThroughOptions.VerticalVaries
                bBringThroughHDivs = False
                bBringThroughVDivs = bIsGrillePattern
        End Select
        ' Determine visibility of n# high, n# wide, radius pattern
        Dim bRadiusPatternVisible As Boolean = oGlass.Questions("Number of Radius Bars").Visible
        ' Both visibility flags are read once, before any answer below changes. Every later
        ' branch uses these values, not live ones.
        Dim bWideHighPatternVisible As Boolean = oGlass.Questions("Number Wide").Visible

        oPrevious = GetPreviousHorizontalGrilleBars(oGlass, oJoineryType)
        ' nPreviousBars is overwritten by the shape-specific counts below.
        nPreviousBars = oPrevious.Count
        ' per 6.2 release notes change where the question exists
        oQuestion = oGlass.Questions("Bring Horizontal Bars Through")
        bMatchesPrevious = True
        If nPreviousBars >= 1 Then 'previous array of grillebars
            ' A question that was hidden defaults to "Yes" when it first becomes relevant.
            If Not oQuestion.Visible Then oQuestion.CurrentAnswer = oQuestion.Answers("Yes")
            oQuestion.Answers("Yes").Visible = True
            ' It stays hidden when Grille Division Type is "None".
            oQuestion.Visible = Not bHumanBeingPicks
            oQuestion.Locked = False
            ' Do not show "Yes" if n wide and previous includes a step down sidelight
            Select Case eShape
                Case WindowTypes.CustomRoundTop, WindowTypes.CustomArchedSidelight2
                    oQ2 = oGlass.Questions("Lower Rectangle Pattern")
                    ' With no lower rectangle pattern, a single horizontal hub among the
                    ' previous bars removes "Yes" for these shapes.
                    If Not IsNothing(oQ2) AndAlso oQ2.CurrentStringValue = "No" Then
                        For Each oSubGrilleBar In oPrevious
                            Select Case oSubGrilleBar.GrilleBarType
                                Case GrilleBarTypes.HorizontalHub
                                    oQuestion.Answers("Yes").Visible = False
                                    If oQuestion.CurrentStringValue = "Yes" Then oQuestion.CurrentAnswer = oQuestion.Answers("No")
                            End Select
                        Next oSubGrilleBar
                    End If
            End Select
            If bBringThroughVDivs Then
                ' Number High must equal the count that bringing bars through sets to keep "Yes". For
                ' example, under a daylight-opening reference on a rectangular pane, 2 previous bars
                ' and Number High 2 hides "Yes" and forces "No".
                Dim nExpectedHigh As Integer = nPreviousBars
                If oJoineryType.WideHighReference = WideHighReference.Daylight_Opening And eShape <> WindowTypes.CustomRoundTop And eShape <> WindowTypes.CustomRectangleArchedSidelight2 And eShape <> WindowTypes.CustomArchedSidelight2 Then nExpectedHigh = nPreviousBars + 1
                If oGlass.Questions("Number High").CurrentFloatValue <> nExpectedHigh Then
                    oQuestion.Answers("Yes").Visible = False
                    If oQuestion.CurrentStringValue = "Yes" Then
                        oQuestion.CurrentAnswer = oQuestion.Answers("No")
                    End If
                End If
            End If
        Else
            'No previous horizontal grille bars
            oQuestion.Visible = False
            ' With no previous bars, "No" is forced so the block below cannot copy counts.
            oQuestion.CurrentAnswer = oQuestion.Answers("No")
        End If
        ' Bring Horizontal Hubs/Sashes Through
        ' The following code updates the number high, number wide and number of radius
        ' bars for the whole glass.
        If oQuestion.CurrentStringValue = "Yes" Then
            If eShape = WindowTypes.CustomPentagonArchedSidelight2 _
             Or eShape = WindowTypes.CustomTrapezoidArchedSidelight Then
                ' Forcing the multi-panel flag for these shapes also removes the vertical
                ' bring-through question.
                bMultiPanelWindow = True    ' since the custom trapezoids are so general
                ' I set all custom bringthrough olds equal to true because
                ' I need to force them to cascade through to all the glass
                ' On Reflection I think it does more harm than good
                ' And the general solution is limited by how we refer to these glasses
                ' in terms of number wide/high
            End If
            If bWideHighPatternVisible Then
                oQ2 = oGlass.Questions("Number High")
                If oJoineryType.WideHighReference = WideHighReference.Daylight_Opening Then
                    ' wide and high are based on the daylight opening of the glass unit
                    Select Case eShape
                        Case WindowTypes.CustomRoundTop
                            ' For Round Top, Wide and High value is based on sum of
                            ' Horizontal hubs and stepdown arches
                            oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars)
                        Case WindowTypes.CustomRectangleArchedSidelight2, WindowTypes.CustomArchedSidelight2
                            ' In these cases the high of the rectangle = the high
                            ' of the arched portion for radius pattern = none
                            nPreviousBars = 0
                            For Each oSubGrilleBar In oPrevious
                                Select Case oSubGrilleBar.GrilleBarType
                                    Case GrilleBarTypes.HorizontalHub
                                        'This is to be the same as Round Top
                                        'Omit the horizontal stepdown members
                                        nPreviousBars = nPreviousBars + 1
                                End Select
                            Next oSubGrilleBar
                            oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars)
                        ' For example, 2 previous bars give Number High 3.
                        Case Else
                            ' Normally past number of bars + 1 is the number wide
                            oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars + 1)
                    End Select
                Else
                    ' Wide and high are based on the number of bars
                    ' Normally past number of bars + 1 is the number wide
                    oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars + 1)
                    ' if we are going to bring a rectangle through an arch configuration set it to be full arch
                    If window.WindowType = WindowTypes.CustomSemiCircle And oJoineryType.RectangleAppliedasSunburst Then
                        ' In this case the high will be the number of previous bars only
                        oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars)
                    End If
                End If
                ' The locked count stops a user from breaking the match with the previous
                ' pane.
                oQ2.Locked = True
                ' the setting above was necessary to ensure that w/h answer objects existed
                ' the setting below IS crude, hacked, code, I have to apply it to force the nWide to be .gt. 1
                ' due to an quirk in WGI that does not set w/h and rpt at the same time
                Select Case eShape
                    ' nPreviousBars is recounted here as step-down verticals only. Hubs from
                    ' the earlier count are dropped.
                    Case WindowTypes.CustomArchedSidelight2
                        ' In these cases the Radius Bar number = number of stepdown vertical
                        ' bars and there cannot be any hubs
                        nPreviousBars = 0

                        For Each oSubGrilleBar In oPrevious
                            Select Case oSubGrilleBar.GrilleBarType
                                Case GrilleBarTypes.StepDownVertical
                                    nPreviousBars = nPreviousBars + 1
                            End Select
                        Next oSubGrilleBar
                        oQ2 = oGlass.Questions("Number of Radius Bars")
                        If Not IsNothing(oQ2) Then
                            ' With no step-down verticals, Number of Radius Bars is neither
                            ' set nor locked.
                            If nPreviousBars > 0 Then
                                oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars)
                                oQ2.Locked = True
                            End If
                        End If
                        oQ2 = oGlass.Questions("Number Wide")
                        If Not IsNothing(oQ2) Then
                            Select Case oJoineryType.WideHighReference
                                Case WideHighReference.Daylight_Opening
                                    ' Daylight opening counts spaces, not bars. For example, 2
                                    ' step-down verticals give Number Wide 3, or 2 under
                                    ' Number_Of_Bars.
                                    nPreviousBars = nPreviousBars + 1
                                Case WideHighReference.Number_Of_Bars

                            End Select

                            If nPreviousBars > 1 Then
                                oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars)
                                oQ2.Locked = True
                                ' Setting this skips the whole vertical bring-through block
                                ' below. That question is then hidden and answered "No".
                                bMultiPanelWindow = True
                            End If
                        End If
                End Select
            Else
                ' Without a wide/high pattern, the previous horizontal count becomes the
                ' radius bar count directly.
                oQ2 = oGlass.Questions("Number of Radius Bars")
                oQ2.CurrentAnswer = oQ2.Answers(nPreviousBars)
                oQ2.Locked = True
            End If

        End If
        ' The vertical block runs only when no multi-panel condition was found above.
        If Not bMultiPanelWindow Then
            oQuestion = oGlass.Questions("Bring Vertical Bars Through")
            oQuestion.Locked = False
            oPreviousV = GetPreviousVerticalGrilleBars(oGlass, oJoineryType)
            ' bMatchesPrevious from the horizontal check is discarded here. nPreviousWideHubs
            ' and nPreviousRadiusBars are read from here on.
            bMatchesPrevious = ValidatePreviousGrilleBars(oGlass, oPreviousV, nPreviousWideHubs, nPreviousRadiusBars, eVerticalHub)
            If bBringThroughHDivs And bMatchesPrevious Then
                If bWideHighPatternVisible Then
                    Dim nPreviousWide As Integer = oGlass.Questions("Number Wide").CurrentFloatValue
                    ' The hub count is compared in daylight-opening terms. For example, Number
                    ' Wide 2 under Number_Of_Bars compares as 3.
                    If oJoineryType.WideHighReference = WideHighReference.Number_Of_Bars Then nPreviousWide = nPreviousWide + 1
                    If nPreviousWideHubs <> nPreviousWide Then
                        bMatchesPrevious = False
                    End If
                Else
                    If nPreviousRadiusBars <> oGlass.Questions("Number of Radius Bars").CurrentFloatValue Then
                        bMatchesPrevious = False
                    End If
                End If
            End If
            If oPreviousV.Count > 0 Then
                ' As for horizontal bars, a newly shown question defaults to "Yes".
                If Not oQuestion.Visible Then oQuestion.CurrentAnswer = oQuestion.Answers("Yes")
                oQuestion.Visible = Not bHumanBeingPicks
            Else
                oQuestion.Visible = False
                oQuestion.CurrentAnswer = oQuestion.Answers("No")
            End If
            If bMatchesPrevious Then
                ' "Yes" is restored as the answer when it had been hidden and the pane matches
                ' again.
                If Not oQuestion.Answers("Yes").Visible And oQuestion.CurrentStringValue = "No" Then
                    oQuestion.CurrentAnswer = oQuestion.Answers("Yes")
                End If
                oQuestion.Answers("Yes").Visible = True
            Else
                oQuestion.Answers("Yes").Visible = False
            End If
            ' Only allow Custom Aligned if first grille pattern for window is aligned
            oPrevious = GetPreviousPoints(oGlass)
            ' A second check over previous points fills the V counts, and those feed only the
            ' "Custom Aligned" branch.
            bMatchesPrevious = ValidatePreviousGrilleBars(oGlass, oPrevious, nPreviousWideHubsV, nPreviousRadiusBarsV, eHorizontalHub)
            If bMatchesPrevious Then
                oQuestion.Answers("Custom Aligned").Visible = True
            Else
                oQuestion.Answers("Custom Aligned").Visible = False
            End If
            If oQuestion.Visible Then
                For Each oAns In oQuestion.Answers
                    ' If the current answer has been hidden, the first visible answer in list
                    ' order replaces it.
                    If oAns.StringValue = oQuestion.CurrentStringValue AndAlso Not oAns.Visible Then
                        bHumanBeingPicksRadius = True
                    End If
                Next
                If bHumanBeingPicksRadius Then
                    For Each oAns In oQuestion.Answers
                        If oAns.Visible Then
                            oQuestion.CurrentAnswer = oAns
                            Exit For
                        End If
                    Next
                End If
            End If
            If oQuestion.CurrentStringValue = "Yes" Then
                oQ2 = oGlass.Questions("Number Wide")
                If bWideHighPatternVisible Then
                    If oJoineryType.WideHighReference = WideHighReference.Daylight_Opening Then
                        oQ2.CurrentAnswer = oQ2.Answers(nPreviousWideHubs)
                    Else
                        ' This is the inverse of the comparison above. For example, 3 hubs
                        ' give Number Wide 2 under Number_Of_Bars.
                        oQ2.CurrentAnswer = oQ2.Answers(nPreviousWideHubs - 1)
                    End If
                    oQ2.Locked = True
                End If
                ' Set radius bars based on q above
                Select Case eShape
                    ' For these shapes radius bars are set only when a Lower Rectangle Pattern
                    ' question exists and reads "No".
                    Case WindowTypes.CustomCircleRectangle, WindowTypes.CustomRectangleArchedSidelight2 _
                        , WindowTypes.CustomRoundTop, WindowTypes.CustomArchedSidelight2 _
                        , WindowTypes.CustomQuarterCircleRectangle, WindowTypes.CustomEllipseRectangle _
                        , WindowTypes.CustomEllipseSidelight
                        'Do not set radius bar q if glass is not an arch an
                        oQ2 = oGlass.Questions("Lower Rectangle Pattern")
                        If Not IsNothing(oQ2) Then
                            If oQ2.CurrentStringValue = "No" Then bSetRadiusBars = True
                        End If
                    Case Else
                        bSetRadiusBars = True
                End Select
                If bSetRadiusBars Then
                    oQ2 = oGlass.Questions("Number of Radius Bars")
                    If bRadiusPatternVisible And nPreviousRadiusBars >= 0 Then
                        ' A count with no answer leaves the current value unchanged but still
                        ' locks it. A hidden answer falls back to index 0.
                        If Not IsNothing(oQ2.Answers(nPreviousRadiusBars)) Then
                            If oQ2.Answers(nPreviousRadiusBars).Visible Then
                                oQ2.CurrentAnswer = oQ2.Answers(nPreviousRadiusBars)
                            Else
                                oQ2.CurrentAnswer = oQ2.Answers(0)
                            End If
                        End If
                        oQ2.Locked = True
                    End If
                End If
            ElseIf oQuestion.CurrentStringValue = "Custom Aligned" Then
                oQ2 = oGlass.Questions("Number Wide")
                If bWideHighPatternVisible Then
                    If oJoineryType.WideHighReference = WideHighReference.Daylight_Opening Then
                        oQ2.CurrentAnswer = oQ2.Answers(nPreviousWideHubsV)
                    Else
                        oQ2.CurrentAnswer = oQ2.Answers(nPreviousWideHubsV - 1)
                    End If
                    oQ2.Locked = True
                End If
                oQ2 = oGlass.Questions("Number of Radius Bars")
                If bRadiusPatternVisible Then
                    ' Unlike the "Yes" branch, this has no check for a missing or hidden
                    ' answer.
                    oQ2.CurrentAnswer = oQ2.Answers(nPreviousRadiusBarsV)
                    oQ2.Locked = True
                End If
            End If
        Else
            oQuestion = oGlass.Questions("Bring Vertical Bars Through")
            oQuestion.CurrentAnswer = oQuestion.Answers("No")
            oQuestion.Visible = False
        End If
        ' This runs last so answer visibility reflects every answer and lock set above.
        SetAnswerVisibility(oGlass)
    End Sub

#End Region

    ''' <summary>
    ''' Sizing questions are shown only if at least one glass has a "Custom" division type.
    ''' </summary>
    Private Sub SetDOSizeVisibility(ByVal DOSizing As Boolean)
        Dim bHasCustom As Boolean
        For Each oGlass As Glass In glass
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
                bHasCustom = True
                Exit For
            End If
        Next
        Dim bTemp As Boolean
        For Each oGlass As Glass In glass
            ' bTemp is never reset inside the loop, so the glass sharing the last glass's
            ' start point and every glass after it are handled alike. Glasses before that
            ' match keep all three sizing questions hidden.
            If oGlass.StartX = glass(glass.Count - 1).StartX And oGlass.StartY = glass(glass.Count - 1).StartY Then bTemp = True
            ' Any change to the following code must be mirrored in GP15UpdateGlass.SetSpacing
            oGlass.Questions("Vertical Bar Daylight Opening").Visible = False
            oGlass.Questions("Horizontal Bar Daylight Opening").Visible = False
            ' Not every glass has a bar spacing question, so it is checked before use.
            If oGlass.Questions("Grille Bar Spacing") IsNot Nothing Then oGlass.Questions("Grille Bar Spacing").Visible = False
            If bTemp And bHasCustom Then
                ' Daylight-opening sizes and bar spacing are never shown together.
                If DOSizing Then
                    oGlass.Questions("Vertical Bar Daylight Opening").Visible = True
                    oGlass.Questions("Horizontal Bar Daylight Opening").Visible = True
                Else
                    If oGlass.Questions("Grille Bar Spacing") IsNot Nothing Then oGlass.Questions("Grille Bar Spacing").Visible = True
                End If
            End If
        Next

    End Sub

End Class
#End Region
