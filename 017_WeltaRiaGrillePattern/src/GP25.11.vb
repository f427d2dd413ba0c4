' Computes joinery settings, lite counts, glass position labels and clipped grille bars as private
' helpers of the partial GP25 grille pattern class. GetPatternJoineryType fills a JoineryInfo in a
' fixed order: sentinel values, then GetJoineryType, then offset spreading, then Grilleapp
' defaults, then SyncLayerSettings, then the LightSpeed offsets. That JoineryInfo then steers both
' GetLineGrilleBar overloads, which pick the internal bar thickness and decide which glass outline
' clips the main, internal and air-space segment sets of a bar. CalcRadlites and CalcNumLitesTDL
' count lites, either from grille bar segments or from generated TDL glass. CalcNumtouches adjusts
' wide and high counts for diamond touch layouts, reading the shared JoineryI member.
' GetGlassDescription matches glass by reference to produce position labels such as Upper or Left
' Center, the kind of prefix SetGlassQuestionDescriptions puts onto question captions.
Imports System.math
Imports System.Data.OleDb
Imports ZALDETIA.ProdData
Imports ZALDETIA.LookupTable
Imports System.IO
Imports WeltaRia.GrillePattern.ApplicationCode.Utility
Imports ZALDETIA.Utility
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Data
Imports ZALDETIA.Formatter
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Enums
Imports DorroTo.RenderControl.Primes

Partial Public Class GP25
    Inherits clsGrillePattern

    ' The bar angles are in radians; degrees times degToRad gives radians.
    Private Const degToRad As Double = Math.PI / 180

#Region " Private Methods "

#Region "Joinery Methods"

    ''' <summary>
    ''' Returns the radlite count for oGlass. The seed is 1 when the glass itself has a RadLite
    ''' segment and 0 otherwise, and it is forced to 0 for parallelogram and quarter round glass.
    ''' Only while the seed is 1 are RadLite segments of this pattern's not-yet-considered bars
    ''' added on top.
    ''' </summary>
    Private Function CalcRadlites(ByVal oGlass As Glass) As Integer
        ' This function checks all grille bars to see if they have
        ' been extended into the spacer to create additional lites
        ' in the IG.  If the grilles are fake then the lites will be
        ' a single radlite.  Otherwise if the grilles are real then
        ' the spacer is numbered to follow the grilles.  Each grille
        ' that is broken into middles will add just 1 lite in the glass.
        '
        ' First I find all the grille bars that have come into the current
        ' Glass.  Then I filter out as many grille bars as possible.
        '
        ' Next I find all the vertical and horizontal grille bars that 
        ' have come into the current Glass.

        ' Next I filter out any of the grille bars that have already
        ' been to see if they need to be extended into the spacer glass

        ' Finally I look at the segments of the grille bars in the
        ' spacer glass to find out if there are any "middles".

        Dim grilVCount As Integer
        Dim grilHCount As Integer
        Dim checkCount As Integer
        Dim theGB As GrilleBar
        Dim seg As ISegment

        ' Bars already handed to earlier glass, horizontal and vertical together; any bar found
        ' here is left out of the per-bar count below.
        Dim HAGBList As GrilleBarList = GetPreviousHorizontalGrilleBars(oGlass)
        HAGBList.AddRange(GetPreviousVerticalGrilleBars(oGlass))

        ' Make a temporary list of all the current grille bars
        Dim NewGBList As New GrilleBarList
        ' For each of the current grille bars
        For Each theGB In Me.GrilleBars
            ' Assume we will add this grille bar to the current list
            checkCount = 1
            ' Look through all of the previously allocated grille bars to see
            ' if this one has already been considered.
            For Each oGB As GrilleBar In HAGBList
                ' Identity test with Is, so a different GrilleBar object with equal coordinates is
                ' still treated as new.
                If theGB Is oGB Then
                    ' Don't add it to the list
                    checkCount = 0
                    Exit For
                End If
            Next
            ' Does it need to be added
            If checkCount = 1 Then
                ' Yes so add the grille bar to the existing list
                NewGBList.Add(theGB)
            End If
        Next

        ' The existing list is now filtered and need to be checked to see if 
        ' they should become radlites.

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' First check to see if the main instructions for the glass/sloat are
        ' Quarter Round or parallels then there should be no radlites at all.
        ' If not then look at either the extended grille bars or the 
        ' segmented grille bars in the spacer sloat.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' Check to see if any grille bars have become extensions of the grilles
        ' Search thru the segments of the glass and find out how many radlites to start with
        checkCount = 0
        ' True means the per-bar counting block below runs; it is set only when the seed is above
        ' zero and the shape allows radlites.
        Dim blnSkipSectionB As Boolean = False
        ' The seed is at most 1 however many RadLite segments the glass has, because the loop
        ' exits on the first one.
        For Each seg In oGlass.GlassSegments
            If seg.SegmentType = SegmentTypes.RadLite Then
                checkCount = 1
                Exit For
            End If
        Next
        ' The shape check runs after the seed so it can zero it; with the seed at 0 the flag stays
        ' False and the result is 0.
        Select Case oGlass.GlassShape
            Case WindowTypes.Parallelogram, WindowTypes.QuarterRound
                ' If the master glass is quarter round or parallels then you cannot have any radlites at all
                checkCount = 0
            Case Else
                If checkCount > 0 Then
                    ' Force the section B radlite counting code to execute
                    blnSkipSectionB = True
                End If
        End Select

        ' Counts RadLite segments, not bars, and only for bars with four or fewer segments.
        ' Example: seed 1, one new bar with 3 segments of which 1 is RadLite, and another with 6
        ' segments of which 2 are RadLite, gives 1 + 1 + 0 = 2.
        If blnSkipSectionB = True Then
            For Each theGB In NewGBList
                For Each seg In theGB.GrilleBarSegments
                    If seg.SegmentType = SegmentTypes.RadLite Then
                        If theGB.GrilleBarSegments.Count <= 4 Then
                            checkCount = checkCount + 1
                        End If
                    End If
                Next
            Next
        End If
        CalcRadlites = checkCount

    End Function

    ''' <summary>
    ''' Adjusts the wide and high counts in place when the shared JoineryI uses diamond touch-count
    ''' referencing; otherwise both counts come back unchanged. SkipDiamondCornerBars on the Joinery
    ''' argument is cleared on every call, so only the 1 by 1 case leaves it True.
    ''' </summary>
    Private Sub CalcNumtouches(ByRef numwide As Integer, ByRef numhigh As Integer, ByRef Joinery As JoineryInfo)
        Joinery.SkipDiamondCornerBars = False
        If JoineryI.WideHighReference = WideHighReference.DiamondNumberOfTouches Then
            ' Only when both counts are 1: 1 by 1 becomes 2 by 2, with corner bars flagged to be
            ' skipped.
            If numwide = 1 And numhigh = 1 Then
                numwide = numwide + 1
                numhigh = numhigh + 1
                Joinery.SkipDiamondCornerBars = True
            Else
                ' Any other pair drops by one each, e.g. 3 by 4 becomes 2 by 3, and 1 by 3 becomes
                ' 0 by 2.
                numwide = numwide - 1
                numhigh = numhigh - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds to LiteCounter one lite per TDL glass that oGlass generates from the non-spacer bars
    ''' whose midpoints lie in its daylight opening. A piece counts as a radlite when any of its
    ''' drawing primitives is an arc, and as a rectangular lite otherwise.
    ''' </summary>
    Private Sub CalcNumLitesTDL(ByVal oGP As AGrillePattern, ByVal oGlass As Glass, ByRef LiteCounter As LiteCounts, ByVal TempJoinery As JoineryInfo)
        Dim FGB As GrilleBar
        Dim arrGB As New GrilleBarList
        Dim arrGBcur As New GrilleBarList
        For Each FGB In oGP.GrilleBars
            ' Grille bars should in theory always run from high to low
            If FGB.GrilleBarType = GrilleBarTypes.Vertical AndAlso FGB.DrawStartY > FGB.DrawEndY Then
                ' Swaps the ends on the shared bar object itself, so oGP keeps the normalised
                ' order after this call.
                Dim Starty As Single = FGB.DrawStartY
                FGB.DrawStartY = FGB.DrawEndY
                FGB.DrawEndY = Starty
            End If
            ' Tolerance of 1/16 on every side of the opening. Example: a bar from X 10 to 20 has
            ' midpoint 15 and still counts for an opening starting at 15.05, since 15 + 0.0625 >=
            ' 15.05.
            Dim nudge As Single = (1 / 16)
            Dim GBCX As Single = (FGB.DrawStartX) + ((FGB.DrawEndX - FGB.DrawStartX) / 2)
            Dim GBCy As Single = (FGB.DrawStartY) + ((FGB.DrawEndY - FGB.DrawStartY) / 2)
            If (GBCX + nudge) >= (oGlass.DOStartX) And (GBCX - nudge) <= (oGlass.DOStartX + oGlass.DOWidth) And (GBCy + nudge) >= (oGlass.DOStartY) And (GBCy - nudge) <= (oGlass.DOStartY + oGlass.DOHeight) Then
                If FGB.GrilleBarType = GrilleBarTypes.Spacer Then
                    arrGBcur.Add(FGB)
                Else
                    arrGB.Add(FGB)
                End If
            End If
        Next
        Const MinAreaToGenerate As Single = 0.1
        Const MaxAreaToGenerate As Single = 0.1
        Dim retVal As TDLGlassList = oGlass.GenerateTDLGlass(arrGB, MaxAreaToGenerate, MinAreaToGenerate, False)
        ' A Nothing or empty result adds no lites, but TotalLites is still recomputed below.
        If Not IsNothing(retVal) AndAlso retVal.Count > 0 Then
            For Each TDLG As TDLGlass In retVal
                Dim blnlite As Boolean = False
                For Each oLayerContainer As LayerContainer In TDLG.oPC.oLayers
                    For Each odc As Object In oLayerContainer.oprimes
                        ' CType throws for a primitive that is not a DrawArc; the empty Catch
                        ' treats that case as not an arc.
                        Try
                            If Not IsNothing(CType(odc, DrawArc)) Then
                                blnlite = True
                                ' Leaves only the primitive loop; later layers are still scanned,
                                ' but nothing can reset blnlite to False.
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
                If blnlite = True Then
                    LiteCounter.RadLites = LiteCounter.RadLites + 1
                Else
                    LiteCounter.RectLites = LiteCounter.RectLites + 1
                End If
            Next
        End If
        ' Sums all four categories, so gothic and scallop counts passed in by the caller carry
        ' into the total unchanged.
        LiteCounter.TotalLites = LiteCounter.GothicLites + LiteCounter.RadLites + LiteCounter.RectLites + LiteCounter.ScallopLites

    End Sub

    ''' <summary>
    ''' Returns a position label for oglass within FullGlassList: fixed words for two to four glass,
    ''' "DLO n" for any other count, and Nothing for a single glass or when no rule matches. Glass
    ''' are matched by reference through GlassCompare.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow, ByRef Joinery As JoineryInfo) As String

        Dim descr As String
        ' FullGlassList is ByVal, so the reordered list replaces only this method's copy of the
        ' reference; the caller's variable is not reassigned.
        If Joinery.ReorderGlass = True Then
            'need to reorder the array here so that the old method still works
            FullGlassList = ReorderGlass(FullGlassList, True)
        End If


        ' One-based position of oglass in the list; if oglass is absent the count ends at Count +
        ' 1.
        Dim DLOCnt As Integer = 1
        For Each Glass1 As Glass In FullGlassList
            If GlassCompare(oglass, Glass1) = True Then
                Exit For
            Else
                DLOCnt = DLOCnt + 1
            End If
        Next

        ' Case 1 assigns nothing, so the uninitialised String is returned as Nothing.
        Select Case FullGlassList.Count
            Case 1
            Case 2
                ' Y grows upward here: the first glass is Lower when its middle lies below the
                ' start of the second. Example: DOStartY 0 and height 30 give a middle of 15,
                ' which is below the other glass's DOStartY of 32, so list(0) is Lower and list(1)
                ' is Upper.
                If FullGlassList(0).DOStartY + (FullGlassList(0).DOHeight / 2) < FullGlassList(1).DOStartY Then
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        descr = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        descr = "Upper"
                    End If
                ElseIf FullGlassList(1).DOStartY + (FullGlassList(1).DOHeight / 2) < FullGlassList(0).DOStartY Then
                    If GlassCompare(oglass, FullGlassList(1)) = True Then
                        descr = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) = True Then
                        descr = "Upper"
                    End If
                ElseIf FullGlassList(0).DOStartX + (FullGlassList(0).DOWidth / 2) < FullGlassList(1).DOStartX Then
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        descr = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        descr = "Right"
                    End If
                ElseIf FullGlassList(1).DOStartX + (FullGlassList(1).DOWidth / 2) < FullGlassList(0).DOStartX Then
                    If GlassCompare(oglass, FullGlassList(1)) = True Then
                        descr = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) = True Then
                        descr = "Right"
                    End If
                End If
            Case 3

                Dim blnLeftRight As Boolean = False
                Dim blnRightLeft As Boolean = False

                ' Check to see if they are all stacked
                If FullGlassList(0).DOStartY + (FullGlassList(0).DOHeight / 2) < FullGlassList(1).DOStartY Then
                    'Lower...Center...Upper
                ElseIf FullGlassList(1).DOStartY + (FullGlassList(1).DOHeight / 2) < FullGlassList(0).DOStartY Then
                    'end of conditions for if all three stacked
                Else
                    ' At least two glass are side by side...check for the third
                    If FullGlassList(0).DOStartX + (FullGlassList(0).DOWidth / 2) < FullGlassList(1).DOStartX Then
                        blnLeftRight = True
                    ElseIf FullGlassList(1).DOStartX + (FullGlassList(1).DOWidth / 2) < FullGlassList(0).DOStartX Then
                        ' The second glass lies left of the first, so the row is listed right to
                        ' left and the end labels are swapped below.
                        blnLeftRight = True
                        blnRightLeft = True
                    End If
                End If

                ' Labels follow list order, not position, so a stack must already be sorted lower
                ' to upper; a row listed right to left has Left and Right swapped.
                If blnLeftRight = True Then
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        descr = IIf(blnRightLeft, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        descr = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) = True Then
                        descr = IIf(blnRightLeft, "Left", "Right")
                    End If
                Else
                    ' Reached for a stack in either order, and also when the first two glass
                    ' overlap both vertically and horizontally.
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        descr = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        descr = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) = True Then
                        descr = "Upper"
                    End If
                End If
            Case 4
                ' Four glass are labelled by list order alone, left to right, with no coordinate
                ' check.
                If GlassCompare(oglass, FullGlassList(0)) = True Then
                    descr = "Left"
                ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                    descr = "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList(2)) = True Then
                    descr = "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList(3)) = True Then
                    descr = "Right"
                End If
            Case Else
                ' Example: oglass fifth in a list of six gives "DLO 5".
                descr = "DLO " & DLOCnt
        End Select
        GetGlassDescription = descr
    End Function

    ''' <summary>
    ''' Renames, shows or hides the three division questions on oGlass. The description prefix is
    ''' applied when one is given or when the questions are being shown; with an empty description
    ''' and qVisible True, the captions reset to the bare BackendName.
    ''' </summary>
    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, ByVal qVisible As Boolean)
        Dim qUse As String
        Dim qDescr As String
        ' olist drives the renaming and nlist the visibility; both hold the same three question
        ' keys.
        Dim olist() As String = Split("Grille Division Type,Number Wide,Number High", ",")
        Dim nlist() As String = Split("Grille Division Type,Number Wide,Number High", ",")
        Dim str As String
        Dim strlist() As String
        Dim trimval As String
        ' Normalises the prefix so it ends in one space, e.g. " Upper " becomes "Upper ", and the
        ' caption then reads "Upper " followed by the BackendName.
        If Len(GlassDescription) > 0 Then
            GlassDescription = GlassDescription.Trim()
            GlassDescription = GlassDescription & " "
        End If
        If Len(GlassDescription) > 0 Or qVisible Then
            For Each str In olist
                Dim tempQ As Question = oGlass.Questions.Item(str)
                If Not IsNothing(tempQ) Then
                    qUse = tempQ.BackendName
                    tempQ.DisplayName = GlassDescription & qUse
                End If
            Next
        End If
        For Each str In nlist
            Dim tempQ As Question = oGlass.Questions.Item(str)
            If Not IsNothing(tempQ) Then
                tempQ.Visible = qVisible
                ' Showing the division type question also unlocks it; hiding it leaves Locked as
                ' it was.
                If qVisible = True And str = "Grille Division Type" Then
                    tempQ.Locked = False
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Reference identity only: two separate Glass objects with identical sizes compare False, and
    ''' two Nothing arguments compare True.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean

        Dim retVal As Boolean = False
        If Glass1 Is Glass2 Then
            retVal = True
        End If
        Return retVal

    End Function


    ''' <summary>
    ''' Builds the pattern's JoineryInfo in the function's own return variable, reading each value
    ''' back after the step that sets it. Sentinels must come before GetJoineryType, and
    ''' SyncLayerSettings must come before the LightSpeed derivations.
    ''' </summary>
    Private Function GetPatternJoineryType(Optional ByRef oglass As Glass = Nothing) As JoineryInfo
        ' -99 marks values that GetJoineryType did not set. A bar thickness still at -99 passes
        ' the <= 0 test in SyncLayerSettings, and the two ForAnswerVis fields are derived below
        ' only while one of them is still -99.
        GetPatternJoineryType.InternalGrilles.BarThickness = -99
        GetPatternJoineryType.LightSpeedHeightOffset_ForAnswerVis = -99
        GetPatternJoineryType.LightSpeedWidthOffset_ForAnswerVis = -99
        GetJoineryType(GetPatternJoineryType, oglass)


        'tell the pattern to rotate the centers or the touch points        
        If GetPatternJoineryType.WideHighReference = WideHighReference.DiamondNumberOfTouches Then
            ' Touch-count referencing is kept only for diamond patterns; any other pattern falls
            ' back to daylight opening.
            If GetPatternJoineryType.PatternType <> PatternTypes.Diamond Then
                GetPatternJoineryType.WideHighReference = WideHighReference.Daylight_Opening
            End If
        End If

        ' A single coping offset is spread to head, sill and side only when all three are zero.
        ' Example: 0.125 with all sides at 0 gives 0.125 each, while a single non-zero side blocks
        ' the copy.
        If GetPatternJoineryType.InteriorGrilles.CopingOffset <> 0 And GetPatternJoineryType.InteriorGrilles.CopingOffsetHead = 0 And GetPatternJoineryType.InteriorGrilles.CopingOffsetSill = 0 And GetPatternJoineryType.InteriorGrilles.CopingOffsetSide = 0 Then
            GetPatternJoineryType.InteriorGrilles.CopingOffsetHead = GetPatternJoineryType.InteriorGrilles.CopingOffset
            GetPatternJoineryType.InteriorGrilles.CopingOffsetSill = GetPatternJoineryType.InteriorGrilles.CopingOffset
            GetPatternJoineryType.InteriorGrilles.CopingOffsetSide = GetPatternJoineryType.InteriorGrilles.CopingOffset
        End If

        'Setting the default values that are set in GrilleApp but will never be set 
        ' in this because we are not calling base.GetGrilles() to set them. 
        'Don't like it but don't want the GrilleApp settings to overwrite the joinery settings here.
        GetPatternJoineryType.InteriorGrilles.BarThickness = Grilleapp.BarThickness
        ' Cleared here; CalcNumtouches may set it again for a 1 by 1 diamond.
        GetPatternJoineryType.SkipDiamondCornerBars = False
        ' A zero minimum distance takes the Grilleapp default; any non-zero value from
        ' GetJoineryType is kept.
        If GetPatternJoineryType.MinDLODistance = 0 Then GetPatternJoineryType.MinDLODistance = Grilleapp.MinDistance


        ' Runs after the interior defaults and before the LightSpeed fields, which it does not
        ' touch.
        SyncLayerSettings(GetPatternJoineryType)



        ' Same spreading rule as the coping offset: the height offset fills head and sill only
        ' when both are zero.
        If GetPatternJoineryType.LightSpeedHeightOffset <> 0 And GetPatternJoineryType.LightSpeed_HeadOffset = 0 And GetPatternJoineryType.LightSpeed_SillOffset = 0 Then
            GetPatternJoineryType.LightSpeed_HeadOffset = GetPatternJoineryType.LightSpeedHeightOffset
            GetPatternJoineryType.LightSpeed_SillOffset = GetPatternJoineryType.LightSpeedHeightOffset
        End If


        ' Example: head 0.5 and sill 0.25 give a visible height offset of 0.375; the width value
        ' is copied from LightSpeedWidthOffset.
        If GetPatternJoineryType.LightSpeedHeightOffset_ForAnswerVis = -99 Or GetPatternJoineryType.LightSpeedWidthOffset_ForAnswerVis = -99 Then
            GetPatternJoineryType.LightSpeedHeightOffset_ForAnswerVis = (GetPatternJoineryType.LightSpeed_HeadOffset + GetPatternJoineryType.LightSpeed_SillOffset) / 2
            GetPatternJoineryType.LightSpeedWidthOffset_ForAnswerVis = GetPatternJoineryType.LightSpeedWidthOffset
        End If

    End Function


    ''' <summary>
    ''' Copies the flat Internal* joinery fields into the InternalGrilles layer settings. This
    ''' happens only when that layer has no positive bar thickness and no positive coping offset,
    ''' either overall or on every side. Surround settings are copied to the interior layer
    ''' independently of that test.
    ''' </summary>
    Private Sub SyncLayerSettings(ByRef CustomerJoinery As JoineryInfo)

        'the settings that did not get set by the dummylayers
        If CustomerJoinery.InternalGrilles.BarThickness <= 0 And (CustomerJoinery.InternalGrilles.CopingOffset <= 0 Or (CustomerJoinery.InternalGrilles.CopingOffsetHead <= 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide <= 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill <= 0)) Then

            If CustomerJoinery.InternalBarThickness > 0 Then
                CustomerJoinery.InternalGrilles.BarThickness = CustomerJoinery.InternalBarThickness
            End If

            ' Copied whenever the block runs, even when the source is False, unlike the thickness
            ' and offset fields, which are copied only when positive.
            CustomerJoinery.InternalGrilles.DrawToCutLength = CustomerJoinery.InternalDrawn2InsideSpacer
            If CustomerJoinery.InternalInsideSpacerOffset > 0 Then
                CustomerJoinery.InternalGrilles.CopingOffset = CustomerJoinery.InternalInsideSpacerOffset
                If CustomerJoinery.InternalGrilles.CopingOffset <> 0 And CustomerJoinery.InternalGrilles.CopingOffsetHead = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide = 0 Then
                    CustomerJoinery.InternalGrilles.CopingOffsetHead = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSill = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSide = CustomerJoinery.InternalGrilles.CopingOffset
                End If
            End If

            ' Maps between the two start-point enums; any other value leaves CopingStartPoint
            ' unchanged.
            Select Case CustomerJoinery.InternalSpacerOffsetPoint
                Case InternalStartPointEnum.Daylight_Opening
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Daylight_Opening
                Case InternalStartPointEnum.Glass
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Glass
            End Select

            If CustomerJoinery.InternalBarThickness_Checkrail > 0 Then
                CustomerJoinery.InternalGrilles.CheckRailBarThickness = CustomerJoinery.InternalBarThickness_Checkrail
            End If

        End If

        ' Overwrites the interior surround settings only when the joinery-level settings report a
        ' surround.
        If CustomerJoinery.SurroundSettings.HasSurround Then
            CustomerJoinery.InteriorGrilles.SurroundSettings = CustomerJoinery.SurroundSettings
        End If

    End Sub

    ''' <summary>
    ''' Appends one line to a fixed text file, opening and closing it on every call; any failure,
    ''' such as a missing folder, is swallowed.
    ''' </summary>
    Private Sub WriteText(ByVal text As String)
        Try
            Dim sFile As String = "c:\test\DLOSize.txt"
            Dim MyFile As New System.IO.StreamWriter(sFile, True)

            MyFile.WriteLine(text)
            MyFile.Close()
        Catch

        End Try

    End Sub

#End Region ' Joinery Methods


    ''' <summary>
    ''' True when the interior, exterior or internal layer reports a surround; otherwise the
    ''' implicit return value False.
    ''' </summary>
    Private Function UnitHasSurround(ByRef JoineryI As JoineryInfo) As Boolean
        If JoineryI.InteriorGrilles.SurroundSettings.HasSurround Then
            UnitHasSurround = True
        End If
        If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then
            UnitHasSurround = True
        End If
        If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then
            UnitHasSurround = True
        End If
    End Function


#Region " GrilleBar Methods "

    ''' <summary>
    ''' Builds a bar through the given point at the given angle on oGlass, then swaps in segment
    ''' sets clipped to other outlines. Main segments come from oSurroundGlass, internal segments
    ''' from oSpacerGlass, and air-space segments from the exterior glass, each only when that
    ''' outline is available and yields segments.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim BarThickness_Internal As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            BarThickness_Internal = JoineryType.InternalGrilles.BarThickness
            ' Checkrail bars get their own internal thickness; a bar counts as a checkrail when
            ' BarThickness matches CheckrailThickness within 0.0001. Example: BarThickness 1.0,
            ' CheckrailThickness 1.0, internal 0.5 and checkrail internal 0.75 give 0.75.
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                BarThickness_Internal = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If
        If BarThickness_Internal > 0 Then
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, BarThickness_Internal)
        Else
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If

        ' An empty surround result keeps the segments from oGlass rather than clearing them.
        If Not oSurroundGlass Is Nothing Then
            Dim tempgb As GrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If tempgb.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegments = tempgb.GrilleBarSegments
            End If
            tempgb = Nothing
        End If

        ' Internal segments come from the spacer outline only when the internal layer is drawn to
        ' cut length; otherwise the internal segments from oGlass stay.
        If BarThickness_Internal > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            Dim tempgb As GrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, BarThickness_Internal)
            If tempgb.GrilleBarSegmentsInternal.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegmentsInternal = tempgb.GrilleBarSegmentsInternal
            End If
            tempgb = Nothing
        End If

        ' Exterior bars use their own thickness and are clipped to the exterior glass when drawn
        ' to cut length, else to oGlass; the result lands in GrilleBarSegmentsAirSpace.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            Dim tempgb As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tempgb = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                tempgb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If tempgb.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegmentsAirSpace = tempgb.GrilleBarSegments
            End If
        End If

    End Function

    ''' <summary>
    ''' Touch variant: the bar ends where it meets TouchObj, and startTouch chooses which end
    ''' touches. Each layer is matched to the same layer of the touched bar by cloning TouchObj and
    ''' substituting its internal or air-space segments before recomputing.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal TouchObj As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim BarThickness_Internal As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            BarThickness_Internal = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Math.Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                BarThickness_Internal = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If
        If BarThickness_Internal > 0 Then
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, BarThickness_Internal)
            ' If TouchObj is Nothing or not a GrilleBar, the clone throws and is set to Nothing,
            ' so the first result, computed against TouchObj as given, is kept.
            Dim tempTouchObj As New GrilleBar
            Try
                tempTouchObj = CType(TouchObj, GrilleBar).CloneMe()
                tempTouchObj.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch
                tempTouchObj = Nothing
            End Try
            If Not IsNothing(tempTouchObj) Then
                GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, tempTouchObj, BarThickness_Internal)
            End If
        Else
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If
        ' Exactly one of StartTouch and EndTouch ends up True, following startTouch.
        If startTouch = True Then
            GetLineGrilleBar.StartTouch = True
            GetLineGrilleBar.EndTouch = False
        Else
            GetLineGrilleBar.StartTouch = False
            GetLineGrilleBar.EndTouch = True
        End If

        ' Only a bar typed Vertical or Horizontal whose ends are not aligned within 0.0001 is
        ' retyped from its angle; other bars keep the type set by oGlass.
        If (GetLineGrilleBar.GrilleBarType = GrilleBarTypes.Vertical And Math.Abs(GetLineGrilleBar.DrawStartX - GetLineGrilleBar.DrawEndX) > 0.0001) Or (GetLineGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal And Math.Abs(GetLineGrilleBar.DrawStartY - GetLineGrilleBar.DrawEndY) > 0.0001) Then
            Dim tAngle As Single = 1 * degToRad

            ' Angle is in radians, with a band of 1 degree, about 0.01745. Near 0, 180 or 360
            ' degrees means Horizontal and near 90 or 270 means Vertical. Anything else is Angled,
            ' including negative angles and angles past 360; for example 45 degrees gives Angled.
            If (angle >= 0 And angle < tAngle) Or (angle < 180 * degToRad + tAngle And angle > 180 * degToRad - tAngle) Or (angle > 360 * degToRad - tAngle And angle <= 360 * degToRad) Then   ''freezeangle...99.00365
                GetLineGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal
            ElseIf (angle > 90 * degToRad - tAngle And angle < 90 * degToRad + tAngle) Or (angle < 270 * degToRad + tAngle And angle > 270 * degToRad - tAngle) Then  ''freezeangle...189.00631
                GetLineGrilleBar.GrilleBarType = GrilleBarTypes.Vertical
            Else
                GetLineGrilleBar.GrilleBarType = GrilleBarTypes.Angled
            End If
        End If

        ' The surround bar touches TouchObj as given, without swapping in a layer's segments.
        If Not oSurroundGlass Is Nothing Then
            Dim tempgb As GrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
            If tempgb.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegments = tempgb.GrilleBarSegments
            End If
        End If

        ' Recomputed against a clone carrying the touched bar's internal segments; if cloning
        ' fails, the first spacer result stays.
        If BarThickness_Internal > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            Dim tempgb As GrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, BarThickness_Internal)
            Dim tempTouchObj As New GrilleBar
            Try
                tempTouchObj = CType(TouchObj, GrilleBar).CloneMe()
                tempTouchObj.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch
                tempTouchObj = Nothing
            End Try
            If Not IsNothing(tempTouchObj) Then
                tempgb = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, tempTouchObj, BarThickness_Internal)
            End If
            If tempgb.GrilleBarSegmentsInternal.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegmentsInternal = tempgb.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            Dim tempgb As GrilleBar
            ' The air-space segments of the touched bar stand in for its main segments when
            ' clipping to the exterior glass.
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tempgb = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
                Dim tempTouchObj As New GrilleBar
                Try
                    tempTouchObj = CType(TouchObj, GrilleBar).CloneMe()
                    tempTouchObj.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsAirSpace
                Catch
                    tempTouchObj = Nothing
                End Try
                If Not IsNothing(tempTouchObj) Then
                    tempgb = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, tempTouchObj)
                End If
            Else
                ' Without cut-length drawing, the exterior bar is clipped to oGlass against
                ' TouchObj unchanged.
                tempgb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            End If
            If tempgb.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegmentsAirSpace = tempgb.GrilleBarSegments
            End If
        End If

    End Function

#End Region ' GrilleBar Methods


#End Region ' Private Methods

#Region " Protected Methods "


#End Region ' Protected Methods

#Region " Public Methods "

#End Region ' Public Methods

End Class
