Option Strict Off
Option Explicit On 

Imports System.Math
Imports WeltaRia.BaseWindowComponents
Imports WeltaRia.Utility
Imports Microsoft.Win32
Imports ZALDETIA.Interface

Partial Public Class GP12
    Inherits clsGrillePattern

    ''' <summary>
    ''' Names a pane by its position in FullGlassList, e.g. "Upper", so its questions can be
    ''' prefixed. Panes are matched by reference, so oglass must be the same instance that the list
    ''' holds.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow, ByRef Joinery As JoineryInfo) As String

        Dim NumGlasses As Integer
        Dim iGlass As Integer
        Dim g As Glass
        Dim strGlassDescription As String


        ' FullGlassList is ByVal, so the reordered list replaces only the local reference and the
        ' caller's variable is unchanged. The reorder has to come before the search below, because
        ' both the index and the names follow list order.
        If Joinery.ReorderGlass Then
            FullGlassList = ReorderGlass(FullGlassList, True)
        End If

        'Loop through all glass, and find where the passed in glass is.
        iGlass = 1
        For Each g In FullGlassList
            If GlassCompare(oglass, g) Then
                Exit For
            End If
            iGlass = iGlass + 1
        Next

        NumGlasses = FullGlassList.Count

        ' Two panes count as stacked when one pane's vertical midpoint is less than the other's
        ' DOStartY. Example: StartY 0 and Height 20 give a midpoint of 10, and a second pane at
        ' StartY 20 passes (10 < 20), so the first pane is named "Lower". The vertical tests run
        ' first, so a diagonal offset gets Lower/Upper. If no test passes, e.g. for overlapping
        ' panes, nothing is assigned.
        Select Case NumGlasses
            ' A single pane gets no description and Nothing is returned.
            ' SetGlassQuestionDescriptions treats that as empty, since Len(Nothing) is 0.
            Case 1
                'this should never happen.

            Case 2
                'Figure out if there are 2 horizontal or 2 vertical glasses
                If (FullGlassList(0).DOStartY + (FullGlassList(0).DOHeight / 2)) < (FullGlassList(1).DOStartY) Then
                    'Bottom/Top Glasses
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        ' The pane with the smaller DOStartY is named Lower in both list orders.
                        strGlassDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        strGlassDescription = "Upper"
                    End If
                ElseIf (FullGlassList(1).DOStartY + (FullGlassList(1).DOHeight / 2)) < (FullGlassList(0).DOStartY) Then
                    'Glasses are in reverse order
                    'Bottom/Top Glasses
                    If GlassCompare(oglass, FullGlassList(1)) Then
                        ' Same names as above with the indexes swapped, so here the name follows
                        ' geometry rather than list order.
                        strGlassDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) Then
                        strGlassDescription = "Upper"
                    End If
                ElseIf (FullGlassList(0).DOStartX + (FullGlassList(0).DOWidth / 2)) < (FullGlassList(1).DOStartX) Then
                    'Left/Right Glasses
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        ' The pane with the smaller DOStartX is named Left in both list orders.
                        strGlassDescription = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        strGlassDescription = "Right"
                    End If
                ElseIf (FullGlassList(1).DOStartX + (FullGlassList(1).DOWidth / 2)) < (FullGlassList(0).DOStartX) Then
                    'Glasses are in reverse order
                    'Left/Right Glasses
                    If GlassCompare(oglass, FullGlassList(1)) Then
                        strGlassDescription = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) Then
                        strGlassDescription = "Right"
                    End If
                End If
            Case 3
                ' Only the first two panes are compared; the third is taken to continue the same
                ' row or column. The two stacked tests have empty bodies, so IsHoriz stays False
                ' for them. Panes that match none of the four tests also get the
                ' Lower/Center/Upper names.
                Dim IsHoriz As Boolean
                Dim IsRevHoriz As Boolean = False
                IsHoriz = False
                'Figure out if there are 3 horiz or 3 vertical glasses
                If (FullGlassList(0).DOStartY + (FullGlassList(0).DOHeight / 2)) < (FullGlassList(1).DOStartY) Then
                ElseIf (FullGlassList(1).DOStartY + (FullGlassList(1).DOHeight / 2)) < (FullGlassList(0).DOStartY) Then
                Else
                    'determine if the glasses are side by side
                    If (FullGlassList(0).DOStartX + (FullGlassList(0).DOWidth / 2)) < (FullGlassList(1).DOStartX) Then
                        ' Left/Center/Right Glasses
                        IsHoriz = True
                    ElseIf (FullGlassList(1).DOStartX + (FullGlassList(1).DOWidth / 2)) < (FullGlassList(0).DOStartX) Then
                        ' Right/Center/Left Glasses
                        IsHoriz = True
                        IsRevHoriz = True
                    End If
                End If

                ' In the horizontal case index 0 is named Left, or Right when the list runs right
                ' to left. The geometry picks which name set applies.
                If IsHoriz Then
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        strGlassDescription = IIf(IsRevHoriz, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        strGlassDescription = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) Then
                        strGlassDescription = IIf(IsRevHoriz, "Left", "Right")
                    End If
                Else
                    ' Here index 0 is Lower and index 2 is Upper, and the code does not check
                    ' which pane is higher.
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        strGlassDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        strGlassDescription = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) Then
                        strGlassDescription = "Upper"
                    End If
                End If

            ' Four panes are named by list index alone with no geometry test, so the names are
            ' right only when the list runs left to right.
            Case 4 ' Left/Left Center/Right Center/Right Glasses
                If GlassCompare(oglass, FullGlassList(0)) Then
                    strGlassDescription = "Left"
                ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                    strGlassDescription = "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList(2)) Then
                    strGlassDescription = "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList(3)) Then
                    strGlassDescription = "Right"
                End If
            ' Zero panes, and five or more, get "DLO n" with the 1-based position: the third of
            ' six panes gives "DLO 3". With zero panes the loop never runs, iGlass stays 1 and the
            ' result is "DLO 1".
            Case Else

                strGlassDescription = "DLO " & CStr(iGlass)
        End Select

        Return strGlassDescription

    End Function
    ''' <summary>
    ''' Prefixes the three grille questions of oGlass with the pane description and sets their
    ''' visibility. Questions the pane doesn't have are skipped.
    ''' </summary>
    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, ByVal qVisible As Boolean)
        Dim strQ As String
        Dim q As Question
        Dim backend As String

        ' asarQ and asarV list the same names. The first array drives renaming and the second
        ' drives Visible.
        Dim asarQ() As String = Split("Grille Division Type,Number Wide,Number High", ",")
        Dim asarV() As String = Split("Grille Division Type,Number Wide,Number High", ",")

        ' A non-empty description gets a trailing space, so "Upper" with a backend name "Number
        ' Wide" shows as "Upper Number Wide".
        If Len(GlassDescription) > 0 Then
            GlassDescription = GlassDescription.Trim()
            GlassDescription += " "
        End If

        ' With an empty description and qVisible True, DisplayName is reset to the bare
        ' BackendName. With an empty description and qVisible False, names are left as they are.
        If Len(GlassDescription) > 0 Or qVisible = True Then
            For Each strQ In asarQ
                q = oGlass.Questions(strQ)
                If Not IsNothing(q) Then
                    backend = q.BackendName
                    ' The name is rebuilt from BackendName each time, so repeated calls don't
                    ' stack prefixes.
                    q.DisplayName = GlassDescription & backend
                End If
            Next strQ
        End If

        ' Visibility is applied on every call, even when names are left unchanged.
        For Each strQ In asarV
            q = oGlass.Questions(strQ)
            If Not IsNothing(q) Then
                q.Visible = qVisible
            End If
        Next strQ
    End Sub

    ''' <summary>
    ''' True only when both arguments refer to the same object. Two Glass instances with identical
    ''' geometry are not equal here, and two Nothing values compare True.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean
        Dim ReturnStatus As Boolean = False

        If Glass1 Is Glass2 Then
            ReturnStatus = True
        End If

        Return ReturnStatus
    End Function

    ''' <summary>
    ''' A bar counts as drawn only when every list that applies holds more than two segments.
    ''' GrilleBarSegments is always checked. The internal list is checked only when
    ''' InternalBarThickness &gt; 0, and the air-space list only when exterior grilles are drawn
    ''' with a positive thickness. Example: 3 outer segments and 2 internal segments, with internal
    ''' thickness set, gives False.
    ''' </summary>
    Private Function ValidateGrilleBarHasBeenDrawn(ByVal oGB As GrilleBar, ByRef JoineryI As JoineryInfo, ByVal oSpacerGlass As Glass) As Boolean
        Dim ReturnStatus As Boolean = True

        If oGB.GrilleBarSegments.Count <= 2 Then

            'This Grille bar has not been drawn
            ReturnStatus = False

        ElseIf JoineryI.InternalBarThickness > 0 AndAlso oGB.GrilleBarSegmentsInternal.Count <= 2 Then
            'This Grille bar has not been drawn
            ReturnStatus = False
        ElseIf JoineryI.ExteriorGrilles.DrawGrilleBars = True AndAlso JoineryI.ExteriorGrilles.BarThickness > 0 AndAlso oGB.GrilleBarSegmentsAirSpace.Count <= 2 Then
            'This Grille bar has not been drawn
            ReturnStatus = False
        End If

        Return ReturnStatus
    End Function


    ''' <summary>
    ''' Straight bar through (xPoint, yPoint) at angle, built on oGlass and then refined per layer.
    ''' Each later step replaces one list on gb: the surround replaces GrilleBarSegments, the spacer
    ''' replaces GrilleBarSegmentsInternal, and the exterior fills GrilleBarSegmentsAirSpace. A
    ''' layer that yields no segments leaves the earlier list in place.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, _
                                         ByVal yPoint As Single, _
                                         ByVal angle As Single, _
                                         ByVal BarThickness As Single, _
                                         ByVal oGlass As Glass, _
                                         ByVal oSurroundGlass As Glass, _
                                         ByVal oSpacerGlass As Glass, _
                                         ByRef JoineryType As JoineryInfo) As GrilleBar

        'Date: 9-19-08
        'Purpose:  Define a line in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xPoint and yPoint are defined with respect to the Lite coordinate system
        '   The Angle is Measured from the horizontal line ( 1,0 ) parallel with the X axis positive end (right)
        ' Notes:
        '   Anything preceded with DO or D0 means "Drawing Origin" which is a reference to the window's origin 0,0 which can be the UL corner or other location
        '   outside of the drawing area.
        'Called from:   This library.
        'Inputs:   The necessary inputs to point and draw a line.
        'Outputs:  Response from what calls this library.

        ' If a GB is drawn twice like a spacer or an overlay the NEW processing should be Modified.
        'Changes:  Overloaded: version 1 does not send back to beginning of grille  v2 does

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        ' Passing InternalBarThickness makes oGlass build internal segments as well; without it
        ' only outer segments are built.
        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, JoineryType.InternalBarThickness)
        Else
            ' Draw GB into Outer Lite
            gb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If

        'If oSurroundGlass and oSpacerGlass are not nothing GB segments are added if any are found


        If Not oSurroundGlass Is Nothing Then
            ' The surround is drawn without the internal thickness, since only its outer segments
            ' are taken.
            gbSpcr = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
            gbSpcr = Nothing
        End If

        'Only draw Internal GB into Spacer if the Internal GB Thickness is > 0 and the user clicked the Internal Grilles to draw in the spacer.  This
        'does minimal processing if not needed.

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            ' Drawn only when internal grilles are enabled and set to reach into the spacer.
            ' Otherwise gb keeps the internal segments from oGlass.
            gbSpcr = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
            gbSpcr = Nothing
        End If


        ' Exterior bars use their own thickness. With DrawToCutLength they are cut against the
        ' exterior glass, and when that glass is Nothing they fall back to oGlass. The result's
        ' outer segments become gb's air-space segments, and the other lists are left untouched.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                gbSpcr = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If
        Return gb
    End Function

    ''' <summary>
    ''' Same layering as the overload above, with startTouch and TouchObj passed to every layer.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, _
                                          ByVal yPoint As Single, _
                                          ByVal angle As Single, _
                                          ByVal BarThickness As Single, _
                                          ByVal startTouch As Boolean, _
                                          ByVal TouchObj As Object, _
                                          ByVal oGlass As Glass, _
                                          ByVal oSurroundGlass As Glass, _
                                          ByVal oSpacerGlass As Glass, _
                                          ByRef JoineryType As JoineryInfo) As GrilleBar

        'Date: 9-19-08
        'Purpose:  Define a line in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xPoint and yPoint are defined with respect to the Lite coordinate system
        '   The angle is Measured from the horizontal line ( 1,0 ) parallel with the X axis positive end (right)
        '   The startTouch (Boolean) is True and the GB extesns in a positive direction angle = Pi/2, endtouch is it was False
        ' Notes:
        '   Anything preceded with DO or D0 means "Drawing Origin" which is a reference to the window's origin 0,0 which can be the UL corner or other location
        '   outside of the drawing area.
        'Called from:   This library.
        'Inputs:   The necessary inputs to point and draw a line.
        'Outputs:  Response from what calls this library.

        ' If a GB is drawn twice like a spacer or an overlay the NEW procesing should be Modified.

        ' STARTS AT THE 'LAST' EDGE ASSUMING THE EDGE OF THE WINDOW OPENING 
        ' OR OTHER GRILLE BAR


        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            ' Draw GB into Inner Lite
            gb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, JoineryType.InternalBarThickness)
        Else
            ' Draw GB into Outer Lite
            gb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If

        ' The touch flags are set after drawing and override whatever oGlass set, so exactly one
        ' of StartTouch and EndTouch is True. The later layer steps only replace segment lists, so
        ' these flags survive.
        If startTouch Then
            gb.StartTouch = True
            gb.EndTouch = False
        Else
            gb.StartTouch = False
            gb.EndTouch = True
        End If

        'If oSurroundGlass and oSpacerGlass are not nothing GB segments are added if any are found

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        'Only draw Internal GB into Spacer if the Internal GB Thickness is > 0 and the user clicked the Internal Grilles to draw in the spacer.  This 
        'does minimal processing if not needed.

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            Else
                gbSpcr = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If

        Return gb

    End Function

    ''' <summary>
    ''' Same layering, with startTouch and endTouch passed through unchanged as Object. Unlike the
    ''' Boolean overload, no touch flags are set on gb here.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, _
                                         ByVal yPoint As Single, _
                                         ByVal angle As Single, _
                                         ByVal BarThickness As Single, _
                                         ByVal startTouch As Object, _
                                         ByVal endTouch As Object, _
                                         ByVal oGlass As Glass, _
                                         ByVal oSurroundGlass As Glass, _
                                         ByVal oSpacerGlass As Glass, _
                                         ByRef JoineryType As JoineryInfo) As GrilleBar

        'Date: 12-23-08
        'Purpose:  Define a line in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xPoint and yPoint are defined with respect to the Lite coordinate system
        '   The angle is Measured from the horizontal line ( 1,0 ) parallel with the X axis positive end (right)
        '   The startTouch and enTouch (Object) can be True/False for touching or False/False or Touch/Touch also
        ' Notes:
        '   Anything preceded with DO or D0 means "Drawing Origin" which is a reference to the window's origin 0,0 which can be the UL corner or other location
        '   outside of the drawing area.
        'Called from:   This library.
        'Inputs:   The necessary inputs to point and draw a line.
        'Outputs:  Response from what calls this library.

        ' If a GB is drawn twice like a spacer or an overlay the NEW procesing should be Modified.

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            ' Draw GB into Inner Lite
            gb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
        Else
            ' Draw GB into Outer Lite
            gb = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
        End If

        'If oSurroundGlass and oSpacerGlass are not nothing GB segments are added if any are found

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        'Only draw Internal GB into Spacer if the Internal GB Thickness is > 0 and the user clicked the Internal Grilles to draw in the spacer.  This 
        'does minimal processing if not needed.

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            Else
                gbSpcr = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If

        Return gb

    End Function

    ''' <summary>
    ''' Arc of the given radius around (CenterX, CenterY) from startAngle, layered like
    ''' GetLineGrilleBar. The surround replaces outer segments, the spacer replaces internal ones
    ''' and the exterior fills the air-space list, each only when it yields segments.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, _
                                           ByVal CenterY As Single, _
                                           ByVal radius As Single, _
                                           ByVal startAngle As Single, _
                                           ByVal BarThickness As Single, _
                                           ByVal oGlass As Glass, _
                                           ByVal oSurroundGlass As Glass, _
                                           ByVal oSpacerGlass As Glass, _
                                           ByRef JoineryType As JoineryInfo) As GrilleBar
        'Date: 11-19-08
        'Purpose:  Define a radial in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xCenter and yCenter are defined with respect to the Lite coordinate system unless it is the center
        '
        '   The startAngle is the org angle of the center point of the radius (center of the circle)
        '   startAngle is measured from the right hand horizontal line of the Circle ( 1,0 ) parallel with the X axis positive end (right)
        '   #Measured counter clock wise beginning with 0 /- Pi/2 Radians is Top and (+-) Pi is the Left horizontal (0,0)positions.

        '   The radius is a Positive Value and measured from the center X,Y.  It is the center of the circle

        ' If a GB is drawn twice like a spacer or an overlay the NEW procesing should be Modified.


        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalBarThickness)
        Else
            gb = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                gbSpcr = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If

        Return gb

    End Function

    ''' <summary>
    ''' Radius bar with startTouch and touchObject passed to every layer. Unlike the matching line
    ''' overload, StartTouch and EndTouch are not set on gb here.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, _
                                           ByVal CenterY As Single, _
                                           ByVal radius As Single, _
                                           ByVal startAngle As Single, _
                                           ByVal BarThickness As Single, _
                                           ByVal startTouch As Boolean, _
                                           ByVal touchObject As Object, _
                                           ByVal oGlass As Glass, _
                                           ByVal oSurroundGlass As Glass, _
                                           ByVal oSpacerGlass As Glass, _
                                           ByRef JoineryType As JoineryInfo) As GrilleBar
        'Date: 11-19-08
        'Purpose:  Define a radial in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xCenter and yCenter are defined with respect to the Lite coordinate system unless it is the center of the grille
        '
        '   The startAngle is the org angle of the center point of the radius (center of the circle)
        '   startANgle is measured from the right hand horizontal line of the Circle ( 1,0 ) parallel with the X axis positive end (right)
        '   #Measured counter clock wise beginning with 0 /- Pi/2 Radians is Top and (+-) Pi is the Left horizontal (0,0)positions.

        '   The radius is a Positive Value and measured from the center X,Y.  It is the center of the circle

        ' If a GB is drawn twice like a spacer or an overlay the NEW procesing should be Modified.

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalBarThickness)
        Else
            gb = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
        End If

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
            Else
                gbSpcr = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If

        Return gb

    End Function

    ''' <summary>
    ''' Radius bar with both touch objects passed unchanged to every layer.
    ''' </summary>
    Public Function GetRadiusGrilleBar(ByVal CenterX As Single, _
                                           ByVal CenterY As Single, _
                                           ByVal radius As Single, _
                                           ByVal startAngle As Single, _
                                           ByVal BarThickness As Single, _
                                           ByVal startTouch As Object, _
                                           ByVal endTouch As Object, _
                                           ByVal oGlass As Glass, _
                                           ByVal oSurroundGlass As Glass, _
                                           ByVal oSpacerGlass As Glass, _
                                           ByRef JoineryType As JoineryInfo) As GrilleBar
        'Date: 12-23-08
        'Purpose:  Define a radial in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xCenter and yCenter are defined with respect to the Lite coordinate system unless it is the center of the grille
        '
        '   The startAngle is the org angle of the center point of the radius (center of the circle)
        '   startANgle is measured from the right hand horizontal line of the Circle ( 1,0 ) parallel with the X axis positive end (right)
        '   #Measured counter clock wise beginning with 0 /- Pi/2 Radians is Top and (+-) Pi is the Left horizontal (0,0)positions.

        '   The radius is a Positive Value and measured from the center X,Y.  It is the center of the circle

        ' If a GB is drawn twice like a spacer or an overlay the New procesing should be Modified.

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
        Else
            gb = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
        End If

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            Else
                gbSpcr = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If
        Return gb

    End Function

    ''' <summary>
    ''' Full circle around (CenterX, CenterY), with the same layer order and replacement rules as
    ''' the other bars.
    ''' </summary>
    Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, _
                                           ByVal CenterY As Single, _
                                           ByVal radius As Single, _
                                           ByVal BarThickness As Single, _
                                           ByVal oGlass As Glass, _
                                           ByVal oSurroundGlass As Glass, _
                                           ByVal oSpacerGlass As Glass, _
                                           ByRef JoineryType As JoineryInfo) As GrilleBar

        'Date: 9-19-08
        'Purpose:  Define a radial in Inches, apply a specific Bar Thickness (outside to outside), and pass it back to the Arch library.
        'Assumptions:  The xCenter and yCenter are defined with respect to the Lite coordinate system unless it is the wheter it is the center of the grille
        '   The radius is a Positive Value  measured from the center X,Y.  It is the center of the circle
        ' If a GB is drawn twice like a spacer or an overlay the NEW procesing should be Modified.

        ' Full radial Bar implies the Top of the circle at 0 Rad rather than the start or left of the circle

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalBarThickness)
        Else
            gb = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                gbSpcr = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If
        Return gb

    End Function

    ''' <summary>
    ''' Straight bar between two given points, layered like GetLineGrilleBar.
    ''' </summary>
    Public Function GetGenericLineGrilleBar(ByVal startX As Single, _
                                            ByVal startY As Single, _
                                            ByVal endX As Single, _
                                            ByVal endY As Single, _
                                            ByVal BarThickness As Single, _
                                            ByVal oGlass As Glass, _
                                            ByVal oSurroundGlass As Glass, _
                                            ByVal oSpacerGlass As Glass, _
                                            ByRef JoineryType As JoineryInfo) As GrilleBar

        'Date: 9-22-08
        'Purpose:  Define a line in Inches, apply a specific Bar Thickness (outside to outside), and pass it back.
        'Assumptions:  All xyints are defined with respect to the Lite coordinate system
        ' Notes:
        '   Anything preceded with DO or D0 means "Drawing Origin" which is a reference to the window's origin 0,0 which can be the UL corner or other location
        '   outside of the drawing area.
        'Called from:   This library.
        'Inputs:  The beginning and ending xyint and anything else. No angle is specificly designated.
        'Outputs:  A null if things do not check out and a grille bar if ok.

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalBarThickness)
        Else
            gb = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
        End If

        ' The draw end points record the caller's coordinates, not the ends of any clipped
        ' segment. The layer steps below only replace segment lists, so these values stay as set.
        gb.DrawStartX = startX
        gb.DrawStartY = startY
        gb.DrawEndX = endX
        gb.DrawEndY = endY

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegmentsInternal.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegmentsInternal
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            Else
                gbSpcr = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If

        Return gb

    End Function
    ''' <summary>
    ''' Scallop between two points with the given radius. oGlass is called here without an
    ''' internal-thickness argument, so internal segments come from a second call drawn at
    ''' InternalBarThickness.
    ''' </summary>
    Public Function GetScallopGrilleBar(ByVal startX As Single, _
                                           ByVal startY As Single, _
                                           ByVal endX As Single, _
                                           ByVal endY As Single, _
                                           ByVal radius As Single, _
                                           ByVal barThickness As Single, _
                                           ByVal oGlass As Glass, _
                                           ByVal oSurroundGlass As Glass, _
                                           ByVal oSpacerGlass As Glass, _
                                           ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim gb As GrilleBar
        Dim gbSpcr As GrilleBar

        If JoineryType.InternalBarThickness > 0 Then
            gb = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            Dim gbInternal As GrilleBar
            ' The outer segments of that second bar, drawn at the internal thickness, become gb's
            ' internal segments. GrilleBarSegments keeps the barThickness result.
            gbInternal = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalBarThickness)
            gb.GrilleBarSegmentsInternal = gbInternal.GrilleBarSegments
        Else
            gb = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            gbSpcr = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegments = gbSpcr.GrilleBarSegments
            End If
        End If

        ' The spacer result is read from GrilleBarSegments rather than GrilleBarSegmentsInternal,
        ' matching the way the internal bar is built above.
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not oSpacerGlass Is Nothing Then
            gbSpcr = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalBarThickness)
            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsInternal = gbSpcr.GrilleBarSegments
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                gbSpcr = JoineryType.ExteriorGrilles.Glass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            Else
                gbSpcr = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
            End If

            If gbSpcr.GrilleBarSegments.Count > 0 Then
                gb.GrilleBarSegmentsAirSpace = gbSpcr.GrilleBarSegments
            End If
        End If

        Return gb
    End Function

End Class  'GP12
