' Turns the pattern's drawn grille bars into "specify" dimensions and writes them into the
' numbered Horizontal and Vertical Specify questions of a glass. The layout of those values comes
' from the glass's "Custom Specify Type" answer. Data flows from GrilleBars into a list of
' distinct bars inside the daylight opening, then into sorted arrays of bar centerline
' coordinates. From there it goes into the questions, which are rounded afterwards. For continuous
' types, any rounding leftover is pushed back into selected values. The method reads window,
' Grilleapp and JoineryI, and it may overwrite JoineryI's rounding tolerance and its RoundBar
' flags, so those changes outlast the call.
Imports ZALDETIA.ComponentLibrary
Imports ZALDETIA.ComponentLibrary.ComponentCreator
Imports ZALDETIA.ComponentLibrary.WindowComponentEnums
Imports ZALDETIA.Language
Imports ZALDETIA.Language.WordFetcher
Imports ZALDETIA.Language.LanguageConstants
Imports ZALDETIA.Services
Imports ZALDETIA.Services.ServiceUtilities
Imports ZALDETIA.LogicLibrary
Imports ZALDETIA.Utilities
Imports ZALDETIA.Patterns
Imports ZALDETIA.Utilities.EnumDescription
Imports ZALDETIA.Utilities.PhysicalUnitEnums
Imports ZALDETIA.Utilities.Extensions
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.GlassClassLibrary



Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Sub DrawGrille Methods"

    ''' <summary>
    ''' Needs GrilleBars to already hold drawn coordinates. The code treats a missing question as
    ''' Nothing, so every "... Specify n" question it writes to must exist for the indexes the bar
    ''' counts produce.
    ''' </summary>
    Private Sub SetSpecifyValues(ByVal oGlass As Glass)
        'Puts the specify values into the questions of the glass
        Dim GrilleBarsFinal As New GrilleBarList
        ' The bar thickness is used twice: as the tolerance for merging near-duplicate bars, and
        ' as the width removed from clear openings in the daylight-opening type.
        Dim Gap As Single          'gap between bar and cl of bar
        Gap = Grilleapp.BarThickness 'sets the Gap between bar and Grille cl of bar as equal to the size of the bar thickness


        ' iCnt is reused as the counter in every phase below. ctr is the question number, which
        ' differs from iCnt when values are numbered top to bottom.
        Dim ctr, iCnt As Integer

        ' With no "Custom Specify Type" question the method changes nothing, including the
        ' rounding settings on JoineryI.
        If Not oGlass.Questions("Custom Specify Type") Is Nothing Then
            Dim SpecifyType, SpecifyDirection As String
            Dim VBar, HBar As GrilleBar
            Dim HBarAdd As Boolean
            Dim StartX, StartY As Single
            Dim vSpecify(), hSpecify() As Single
            Dim PrevStartX, PrevStartY, PrevWidth, PrevHeight As Single
            Dim hWidth As Single
            Dim hHeight As Single
            Dim hStartX As Single
            Dim hStartY As Single
            Dim hSpecifyPrevious, vSpecifyPrevious As Single

            SpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            ' Only the phrase "Bottom to Top" is tested later, so any direction text without it
            ' numbers horizontal values from the top. Vertical values are always numbered left to
            ' right.
            If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
                SpecifyDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
            Else
                SpecifyDirection = "Left to Right, Bottom to Top"
                If SpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                    SpecifyDirection = "Left to Right, Top to Bottom"
                End If
            End If


            '***build the distinct set of grille bars for the glass***
            For Each VBar In GrilleBars
                'this only applies to bars whose center lies within the daylight opening
                StartX = VBar.DrawStartX + (VBar.DrawEndX - VBar.DrawStartX) / 2
                StartY = VBar.DrawStartY + (VBar.DrawEndY - VBar.DrawStartY) / 2

                ' Only bars whose midpoint lies strictly inside the daylight opening count; a
                ' midpoint exactly on an opening edge is excluded.
                If StartX > oGlass.DOStartX And StartX < (oGlass.DOStartX + oGlass.DOWidth) And StartY > oGlass.DOStartY And StartY < (oGlass.DOStartY + oGlass.DOHeight) Then

                    ' Set when a bar of the same type is already kept close to this one, so this
                    ' bar is skipped.
                    HBarAdd = False
                    For Each HBar In GrilleBarsFinal
                        If HBar.GrilleBarType = VBar.GrilleBarType Then
                            If VBar.GrilleBarType = GrilleBarTypes.Horizontal Then 'If horiz bar then if we already have another horiz bar with the same start y (within the thickness of the bar) then do nothing
                                ' Two horizontal bars match when their start Y values differ by
                                ' less than Gap. With Gap 0.75 and a kept bar at 20, a bar at 20.5
                                ' is dropped, while one at 21 is kept because 21 - 0.75 = 20.25 is
                                ' not below 20.
                                If VBar.DrawStartY + Gap > HBar.DrawStartY And VBar.DrawStartY - Gap < HBar.DrawStartY Then
                                    HBarAdd = True
                                    Exit For
                                End If
                            ElseIf VBar.GrilleBarType = GrilleBarTypes.Vertical Then
                                ' Same rule for vertical bars, using start X.
                                If VBar.DrawStartX + Gap > HBar.DrawStartX And VBar.DrawStartX - Gap < HBar.DrawStartX Then
                                    HBarAdd = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' The first bar met in GrilleBars order is the one kept, so that order decides
                    ' which copy's coordinate is used.
                    If Not HBarAdd Then
                        GrilleBarsFinal.Add(VBar)
                    End If
                End If
            Next


            '***Get the specify values***
            '**Step 1: collect the cl coordinates of the horizontal and vertical bars
            iCnt = 1
            ' Horizontal and vertical bars are counted separately so each array stays densely
            ' filled from index 1.
            Dim vCnt As Integer = 1
            ' Both arrays are one-based. Slot 0 is a placeholder holding 0, so after filling,
            ' UBound equals the number of bars of that direction, and UBound 0 means none.
            ReDim hSpecify(0)
            ReDim vSpecify(0)

            For Each HBar In GrilleBarsFinal
                If HBar.GrilleBarType = GrilleBarTypes.Horizontal Then

                    ' Each array grows by one element per bar.
                    ReDim Preserve hSpecify(iCnt)
                    hSpecify(iCnt) = HBar.DrawStartY
                    iCnt = iCnt + 1

                ElseIf HBar.GrilleBarType = GrilleBarTypes.Vertical Then

                    ReDim Preserve vSpecify(vCnt)
                    vSpecify(vCnt) = HBar.DrawStartX
                    vCnt = vCnt + 1
                End If
            Next

            ' After sorting, index 1 holds the lowest coordinate. Slot 0, holding 0, is sorted
            ' along with the rest.
            Array.Sort(hSpecify)        'sort the arrays (least to greatest)
            Array.Sort(vSpecify)        'sort the arrays (least to greatest)


            'Get the daylight opening dimensions of the glass
            GetDOWidth(oGlass, window, hStartX, hWidth, JoineryI)
            ' hStartX, hWidth, hStartY and hHeight are only set through these two calls. They are
            ' used below as the daylight opening's edges in the daylight-opening type.
            GetDOHeight(oGlass, window, hStartY, hHeight, JoineryI)

            ' Index of the last specify value when rounding leftovers are redistributed.
            Dim HBarActual As Integer
            ' First holds the sum of the rounded specify values, then the leftover between the
            ' frame size and that sum.
            Dim RoundOffset As Single
            ' Count of bar pairs in the hub types.
            Dim iCenter As Integer

            'cl coordinates from outside of OS window
            Select Case SpecifyType
                ' Each value is a bar centerline measured from the window's own edge. Example with
                ' window StartY 0, Height 60 and bars at 10 and 40: bottom to top gives Specify 1
                ' = 10 and Specify 2 = 40. Top to bottom gives Specify 1 = 60 - 40 = 20 and
                ' Specify 2 = 60 - 10 = 50.
                Case "CL Coordinates from OS Unit"
                    For iCnt = 1 To UBound(hSpecify)

                        If InStr(SpecifyDirection, "Bottom to Top") > 0 Then
                            ctr = iCnt
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (hSpecify(iCnt) - window.StartY)
                        Else
                            ' Reverses the numbering so the highest bar is number 1. The code
                            ' treats StartY + Height as the top edge.
                            ctr = UBound(hSpecify) + 1 - iCnt
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (window.StartY + window.Height) - hSpecify(iCnt)
                        End If
                    Next iCnt

                    '*Step 2: determine specify's for vert bars (derived from the grille cl's)
                    For iCnt = 1 To UBound(vSpecify)
                        ' Vertical centerlines are measured from the window's left edge, one value
                        ' per bar.
                        oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue = (vSpecify(iCnt) - window.StartX)
                    Next iCnt
                ' Same as the unit case, but measured from the glass edges instead of the window.
                Case "CL Coordinates from OS Glass (Baseline)"
                    For iCnt = 1 To UBound(hSpecify)

                        If InStr(SpecifyDirection, "Bottom to Top") > 0 Then
                            ctr = iCnt
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (hSpecify(iCnt) - oGlass.StartY)
                        Else
                            ctr = UBound(hSpecify) + 1 - iCnt
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (oGlass.StartY + oGlass.Height) - hSpecify(iCnt)
                        End If
                    Next iCnt

                    '*Step 2: determine specify's for vert bars (derived from the grille cl's)
                    For iCnt = 1 To UBound(vSpecify)
                        oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue = (vSpecify(iCnt) - oGlass.StartX)
                    Next iCnt
                ' Continuous types give the distance from the frame edge to the first bar, then
                ' from bar to bar, then from the last bar to the far edge, so n bars give n + 1
                ' values.
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                    'cl coordinates from outside of OS glass or unit
                    Select Case SpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            ' Selects whether the glass or the window serves as the outer frame
                            ' for the first and last segments.
                            PrevStartX = oGlass.StartX
                            PrevStartY = oGlass.StartY
                            PrevWidth = oGlass.Width
                            PrevHeight = oGlass.Height
                        Case "CL Coordinates from OS Unit (Continuous)"
                            PrevStartX = window.StartX
                            PrevStartY = window.StartY
                            PrevWidth = window.Width
                            PrevHeight = window.Height

                    End Select

                    ' With n bars, top-to-bottom numbering uses ctr = n + 2 - iCnt. This leaves
                    ' slot 1 free for the topmost segment, which is written after the last bar.
                    For iCnt = 1 To UBound(hSpecify)
                        If InStr(SpecifyDirection, "Bottom to Top") > 0 Then
                            ctr = iCnt
                        Else
                            ctr = UBound(hSpecify) + 2 - iCnt
                        End If

                        If iCnt = 1 Then
                            ' The first bar is measured from the frame's bottom edge.
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (hSpecify(iCnt) - PrevStartY)
                        Else
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (hSpecify(iCnt) - hSpecifyPrevious)
                        End If

                        ' After the last bar, the remaining segment up to the top edge is written.
                        ' It goes to number n + 1 going up, or number 1 going down. Example: frame
                        ' 0 to 60 with bars at 10 and 40 gives 10, 30, 20 bottom to top, and 20,
                        ' 30, 10 top to bottom.
                        If iCnt = UBound(hSpecify) Then
                            If InStr(SpecifyDirection, "Bottom to Top") > 0 Then
                                oGlass.Questions("Horizontal Specify " & ctr + 1).CurrentFloatValue = (PrevStartY + PrevHeight) - hSpecify(iCnt)
                            Else
                                oGlass.Questions("Horizontal Specify " & ctr - 1).CurrentFloatValue = (PrevStartY + PrevHeight) - hSpecify(iCnt)
                            End If
                        End If
                        hSpecifyPrevious = hSpecify(iCnt) 'sets the "previous" hspecify value to equal the prior bars hspecify value so that it will be subtracted from the next bar in the loop
                    Next iCnt

                    ' Vertical segments are always numbered left to right, from the frame's left
                    ' edge.
                    For iCnt = 1 To UBound(vSpecify)
                        ctr = iCnt
                        If iCnt = 1 Then
                            oGlass.Questions("Vertical Specify " & ctr).CurrentFloatValue = (vSpecify(iCnt) - PrevStartX)
                        Else
                            oGlass.Questions("Vertical Specify " & ctr).CurrentFloatValue = (vSpecify(iCnt) - vSpecifyPrevious)
                        End If

                        If iCnt = UBound(vSpecify) Then
                            ' The last vertical segment reaches to the frame's right edge and
                            ' takes number n + 1.
                            oGlass.Questions("Vertical Specify " & ctr + 1).CurrentFloatValue = (PrevStartX + PrevWidth) - vSpecify(iCnt)
                        End If
                        vSpecifyPrevious = vSpecify(iCnt)
                    Next iCnt

                ' Values are clear glass sizes: centerline spacing minus half a bar at each bar
                ' face. Example with opening start 0, height 60, Gap 1 and bars at 20 and 40:
                ' 19.5, 19, 19.5. These add up to 58, which is 60 minus two bar widths.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    'take away the bar thickness from the daylight opening
                    For iCnt = 1 To UBound(hSpecify)
                        If InStr(SpecifyDirection, "Bottom to Top") > 0 Then
                            ctr = iCnt
                        Else
                            ctr = UBound(hSpecify) + 2 - iCnt
                        End If

                        If iCnt = 1 Then
                            ' For a cross pattern, the first horizontal value is copied from the
                            ' "Grille Bar Spacing" answer, and the trailing segment below is not
                            ' written.
                            If JoineryI.PatternType = PatternTypes.Cross Then
                                oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue
                            Else
                                ' Between the opening edge and the first bar, only half a bar is
                                ' inside the measured span.
                                oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (hSpecify(iCnt) - hStartY - Gap / 2)
                            End If
                        Else
                            ' Between two bars, half a bar from each side is removed, which is one
                            ' full Gap.
                            oGlass.Questions("Horizontal Specify " & ctr).CurrentFloatValue = (hSpecify(iCnt) - hSpecifyPrevious - Gap)
                        End If

                        If iCnt = UBound(hSpecify) Then
                            ' The trailing segment to the opening's top edge is written only for
                            ' patterns other than cross.
                            If JoineryI.PatternType <> PatternTypes.Cross Then
                                If InStr(SpecifyDirection, "Bottom to Top") > 0 Then
                                    oGlass.Questions("Horizontal Specify " & ctr + 1).CurrentFloatValue = ((hStartY + hHeight) - hSpecify(iCnt) - Gap / 2)
                                Else
                                    oGlass.Questions("Horizontal Specify " & ctr - 1).CurrentFloatValue = ((hStartY + hHeight) - hSpecify(iCnt) - Gap / 2)
                                End If
                            End If
                        End If
                        hSpecifyPrevious = hSpecify(iCnt) 'sets the "previous" hspecify value to equal the prior bars hspecify value so that it will be subtracted from the next bar in the loop
                    Next iCnt

                    For iCnt = 1 To UBound(vSpecify)
                        ctr = iCnt

                        If iCnt = 1 Then
                            ' Vertical clear openings use the daylight opening's X edge and width,
                            ' with the same half-bar and full-bar deductions.
                            oGlass.Questions("Vertical Specify " & ctr).CurrentFloatValue = (vSpecify(iCnt) - hStartX - Gap / 2)
                        Else
                            oGlass.Questions("Vertical Specify " & ctr).CurrentFloatValue = (vSpecify(iCnt) - vSpecifyPrevious - Gap)
                        End If

                        If iCnt = UBound(vSpecify) Then
                            ' The last vertical value is the clear span from the last bar to the
                            ' opening's right edge.
                            oGlass.Questions("Vertical Specify " & ctr + 1).CurrentFloatValue = (hStartX + hWidth) - vSpecify(iCnt) - Gap / 2
                        End If
                        vSpecifyPrevious = vSpecify(iCnt)
                    Next iCnt
                ' Bars are paired from the outside in, with the first pairing the last, and each
                ' value is the distance between a pair. Numbering starts at the innermost pair.
                Case "Hub(s) Width", "Outside to Outside"
                    'implies a multiple number of hubs, measured in pairs from the outside towards the center

                    Dim Hub As Single = 0

                    If SpecifyType = "Outside to Outside" Then
                        ' Adding one full bar thickness turns a centerline-to-centerline distance
                        ' into an outer-face-to-outer-face distance.
                        Hub = Gap
                    End If
                    ' With no vertical bars, UBound is 0 and no vertical values are written.
                    If UBound(vSpecify) >= 1 Then
                        'Do we have a true CL?
                        If (UBound(vSpecify) / 2) = CInt(UBound(vSpecify) / 2) Then
                            'Even number of vert bars (in pairs on each side)
                            iCenter = CInt(UBound(vSpecify) / 2)
                        Else
                            'Odd number of vert bars (approximates center then)
                            iCenter = CInt((UBound(vSpecify) - 1) / 2)
                        End If

                        ' Example with vertical bars at 10, 20, 40 and 50: iCenter is 2, Specify 2
                        ' = 50 - 10 = 40 and Specify 1 = 40 - 20 = 20. With an odd count such as
                        ' 3, iCenter is 1 and the middle bar is left unpaired.
                        For iCnt = 1 To iCenter
                            oGlass.Questions("Vertical Specify " & iCenter - (iCnt - 1)).CurrentFloatValue = (vSpecify(UBound(vSpecify) - (iCnt - 1)) - vSpecify(iCnt)) + Hub
                        Next iCnt
                    End If

                    If UBound(hSpecify) >= 1 Then
                        'Do we have a true CL?
                        If (UBound(hSpecify) / 2) = CInt(UBound(hSpecify) / 2) Then
                            'Even number of horiz bars (in pairs on each side)
                            iCenter = CInt(UBound(hSpecify) / 2)
                        Else
                            'Odd number of horiz bars (approximates center then)
                            iCenter = CInt((UBound(hSpecify) - 1) / 2)
                        End If

                        For iCnt = 1 To iCenter
                            oGlass.Questions("Horizontal Specify " & iCenter - (iCnt - 1)).CurrentFloatValue = (hSpecify(UBound(hSpecify) - (iCnt - 1)) - hSpecify(iCnt)) + Hub
                        Next iCnt
                    End If
            End Select


            ' A zero or negative tolerance is replaced on JoineryI itself, so the default of 1/32
            ' stays in effect after this call.
            If JoineryI.RoundBarLocationsTolerance <= 0 Then JoineryI.RoundBarLocationsTolerance = 1 / 32

            ' Reset so the vertical sum starts from zero.
            RoundOffset = 0
            ' If the user has changed any vertical value, rounding from glass is switched off on
            ' JoineryI, so the rounding loop below runs. The scan stops at the first missing
            ' "Vertical Changed" number.
            If JoineryI.RoundBarXLocationsfromGlass Then
                iCnt = 1
                Do While Not oGlass.Questions("Vertical Changed " & iCnt) Is Nothing
                    If oGlass.Questions("Vertical Changed " & iCnt).CurrentStringValue = "True" Then
                        JoineryI.RoundBarXLocationsfromGlass = False
                        Exit Do
                    End If
                    iCnt = iCnt + 1
                Loop
            End If

            If Not JoineryI.RoundBarXLocationsfromGlass Then
                iCnt = 1
                ' The loop runs until the first missing question number. Hidden questions are
                ' skipped but do not end the loop.
                Do While Not oGlass.Questions("Vertical Specify " & iCnt) Is Nothing
                    'Round specify to match tolerance
                    If Not oGlass.Questions("Vertical Specify " & iCnt) Is Nothing Then
                        If oGlass.Questions("Vertical Specify " & iCnt).Visible = True Then

                            ' A tolerance that CInt turns into 1 or more is treated as a count of
                            ' decimal places. A smaller fractional tolerance, such as 1/32, is
                            ' treated as a step for RoundNearest.
                            If CInt(JoineryI.RoundBarLocationsTolerance) > 0 Then
                                ' Values whose text has no decimal point are left as they are, but
                                ' they still count toward the sum.
                                If InStr(oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue, ".") > 0 Then
                                    Dim stringSpec As String = CStr(CDbl(oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue))
                                    stringSpec = Math.Round(CSng(stringSpec), CInt(JoineryI.RoundBarLocationsTolerance) + 1)
                                    ' The value is rounded to one extra place and then cut to
                                    ' tolerance digits after the point. Example with tolerance 2
                                    ' and 12.3456: rounding gives 12.346, and cutting at position
                                    ' 3 + 2 gives 12.34.
                                    oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue = CSng(Mid(stringSpec, 1, If(InStr(stringSpec, ".") > 0, InStr(stringSpec, ".") + CInt(JoineryI.RoundBarLocationsTolerance), Len(stringSpec))))
                                End If
                                RoundOffset = RoundOffset + oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue
                            Else
                                ' RoundAllValues rounds every value. OnlyRoundUnchangedValues
                                ' rounds only values whose "Changed" answer is "False", in any
                                ' letter case, but adds every value to the sum. Any other mode
                                ' neither rounds nor sums.
                                If JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                    oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                                    RoundOffset = RoundOffset + oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue
                                ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                                    If UCase(oGlass.Questions("Vertical Changed " & iCnt).CurrentStringValue) = UCase("False") Then
                                        oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                                    End If
                                    RoundOffset = RoundOffset + oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue
                                End If
                            End If
                        End If
                    End If
                    iCnt = iCnt + 1
                Loop
            End If
            ' Leftover is redistributed only in the fractional-step mode and only for continuous
            ' types, whose segments should add up to the full frame size.
            If CInt(JoineryI.RoundBarLocationsTolerance) = 0 Then
                Select Case SpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If RoundOffset > 0 Then
                            If SpecifyType = "CL Coordinates from OS Glass (Continuous)" Then
                                ' The leftover is the frame width minus the sum of the rounded
                                ' segments. Example: width 36 with segments summing to 35.75
                                ' leaves 0.25.
                                RoundOffset = oGlass.Width - RoundOffset
                            ElseIf SpecifyType = "CL Coordinates from OS Unit (Continuous)" Then
                                RoundOffset = window.Width - RoundOffset
                            End If
                            'Find the last vertical bar
                            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                                ' HBarActual is the number of the last segment. When "Number Wide"
                                ' counts bars, the segment count is one more.
                                HBarActual = oGlass.Questions("Number Wide").CurrentFloatValue + (1)
                            Else
                                HBarActual = oGlass.Questions("Number Wide").CurrentFloatValue
                            End If

                            'If the first bar and last bar are changed and there are other bars in between then restack those bars accordingly
                            If oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" And oGlass.Questions("Vertical Changed " & HBarActual).CurrentStringValue = "True" And JoineryI.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                ' Counts the segments the user has not changed, so the leftover
                                ' can be shared among them.
                                Dim VBarChanged As Integer = 0
                                'Any bar that hasn't been changed adjust for round offset

                                For iCnt = 1 To HBarActual
                                    If oGlass.Questions("Vertical Changed " & iCnt).CurrentStringValue <> "True" Then
                                        VBarChanged = VBarChanged + 1
                                    End If
                                Next iCnt

                                If VBarChanged > 0 Then
                                    ' The leftover is split evenly. Example: 0.25 over 2 unchanged
                                    ' segments adds 0.125 to each.
                                    RoundOffset = RoundOffset / VBarChanged

                                    For iCnt = 1 To HBarActual
                                        If oGlass.Questions("Vertical Changed " & iCnt).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Vertical Specify " & iCnt).CurrentFloatValue += RoundOffset
                                        End If
                                    Next iCnt
                                End If
                            ElseIf (oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Vertical Changed " & HBarActual).CurrentStringValue = "True") And JoineryI.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                ' When only one end segment is user-set, the other end absorbs the
                                ' whole leftover.
                                If oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" Then
                                    oGlass.Questions("Vertical Specify " & HBarActual).CurrentFloatValue += RoundOffset
                                Else
                                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue += RoundOffset
                                End If
                            Else
                                'Split the offset between the beginning and ending bars
                                oGlass.Questions("Vertical Specify 1").CurrentFloatValue += (RoundOffset / 2)
                                ' With no end segment changed, or under RoundAllValues, each end
                                ' takes half. Example: 0.25 becomes 0.125 added to each end.
                                oGlass.Questions("Vertical Specify " & HBarActual).CurrentFloatValue += (RoundOffset / 2)
                            End If
                        End If
                End Select
            End If
            ' Reset so the horizontal sum does not include vertical values.
            RoundOffset = 0

            ' Mirrors the vertical check: any changed horizontal value switches off rounding from
            ' glass on JoineryI.
            If JoineryI.RoundBarYLocationsfromGlass Then
                iCnt = 1
                Do While Not oGlass.Questions("Horizontal Changed " & iCnt) Is Nothing
                    If oGlass.Questions("Horizontal Changed " & iCnt).CurrentStringValue = "True" Then
                        JoineryI.RoundBarYLocationsfromGlass = False
                        Exit Do
                    End If
                    iCnt = iCnt + 1
                Loop
            End If

            If Not JoineryI.RoundBarYLocationsfromGlass Then
                iCnt = 1
                Do While Not oGlass.Questions("Horizontal Specify " & iCnt) Is Nothing
                    ' Unlike the vertical loop, the first hidden horizontal question ends the
                    ' loop, so later values are neither rounded nor summed.
                    If oGlass.Questions("Horizontal Specify " & iCnt) Is Nothing OrElse oGlass.Questions("Horizontal Specify " & iCnt).Visible = False Then
                        Exit Do
                    End If

                    'Round specify to match tolerance
                    If CInt(JoineryI.RoundBarLocationsTolerance) > 0 Then
                        If InStr(oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue, ".") > 0 Then
                            Dim stringSpec As String = CStr(CDbl(oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue))
                            stringSpec = Math.Round(CSng(stringSpec), CInt(JoineryI.RoundBarLocationsTolerance) + 1)
                            ' Same round-then-cut step as for vertical values, with tolerance read
                            ' as a count of decimal places.
                            oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue = CSng(Mid(stringSpec, 1, If(InStr(stringSpec, ".") > 0, InStr(stringSpec, ".") + CInt(JoineryI.RoundBarLocationsTolerance), Len(stringSpec))))
                        End If
                        RoundOffset = RoundOffset + oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue
                    Else
                        ' Same mode rules as the vertical values; other modes leave values
                        ' unrounded and unsummed.
                        If JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                            oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                            RoundOffset = RoundOffset + oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue
                        ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                            If UCase(oGlass.Questions("Horizontal Changed " & iCnt).CurrentStringValue) = UCase("False") Then
                                oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                            End If
                            RoundOffset = RoundOffset + oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue
                        End If
                    End If
                    iCnt = iCnt + 1
                Loop
            End If
            ' Horizontal leftover handling mirrors the vertical case, but uses the frame height
            ' and "Number High".
            If CInt(JoineryI.RoundBarLocationsTolerance) = 0 Then
                Select Case SpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If RoundOffset > 0 Then
                            If SpecifyType = "CL Coordinates from OS Glass (Continuous)" Then
                                ' The leftover is the frame height minus the sum of the rounded
                                ' horizontal segments.
                                RoundOffset = oGlass.Height - RoundOffset
                            ElseIf SpecifyType = "CL Coordinates from OS Unit (Continuous)" Then
                                RoundOffset = window.Height - RoundOffset
                            End If
                            'Find the last horizontal bar
                            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                                ' When "Number High" counts bars, the last segment's number is one
                                ' more than that count.
                                HBarActual = oGlass.Questions("Number High").CurrentFloatValue + (1)
                            Else
                                HBarActual = oGlass.Questions("Number High").CurrentFloatValue
                            End If

                            'If the first bar and last bar are changed and there are other bars in between then restack those bars accordingly
                            If oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" And oGlass.Questions("Horizontal Changed " & HBarActual).CurrentStringValue = "True" And JoineryI.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                Dim HBarChanged As Integer = 0
                                'Any bar that hasn't been changed adjust for round offset

                                For iCnt = 1 To HBarActual
                                    If oGlass.Questions("Horizontal Changed " & iCnt).CurrentStringValue <> "True" Then
                                        HBarChanged = HBarChanged + 1
                                    End If
                                Next iCnt

                                If HBarChanged > 0 Then
                                    ' The leftover is shared evenly among horizontal segments the
                                    ' user has not changed.
                                    RoundOffset = RoundOffset / HBarChanged

                                    For iCnt = 1 To HBarActual
                                        If oGlass.Questions("Horizontal Changed " & iCnt).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Horizontal Specify " & iCnt).CurrentFloatValue += RoundOffset
                                        End If
                                    Next iCnt
                                End If

                            ElseIf (oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Horizontal Changed " & HBarActual).CurrentStringValue = "True") And JoineryI.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                ' If only one end segment is user-set, the opposite end takes the
                                ' whole leftover.
                                If oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Then
                                    oGlass.Questions("Horizontal Specify " & HBarActual).CurrentFloatValue += RoundOffset
                                Else
                                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue += RoundOffset
                                End If
                            Else
                                'Split the offset between the beginning and ending bars
                                oGlass.Questions("Horizontal Specify 1").CurrentFloatValue += (RoundOffset / 2)
                                ' Otherwise the first and last horizontal segments each take half
                                ' of the leftover.
                                oGlass.Questions("Horizontal Specify " & HBarActual).CurrentFloatValue += (RoundOffset / 2)
                            End If
                        End If
                End Select
            End If

         End If
    End Sub
#End Region

End Class
