' Builds the grille bar geometry for one pattern by asking several Glass objects for the same bar
' shape and layering their results into one GrilleBar or GrilleBarList. The primary glass gives
' the base bar, passing the internal bar thickness when one is set. The surround glass then
' replaces the main segment list, the spacer glass replaces the internal list when cut-length
' drawing is on, and the exterior settings fill the air-space list. Each later step overwrites a
' list only when its own result is non-empty, so the earlier result stays as the fallback.
' Straight lines, generic lines, arcs, full circles, scallops and gothic arches each get their own
' method.
Option Strict Off
Option Explicit On

Imports RenderControl
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports WeltaRia.GrillePattern.clsGrillePattern.Glass

Partial Public Class GP13
  Inherits clsGrillePattern

  ''' <summary>
  ''' Straight bar through (xPoint, yPoint) at the given angle, clipped against startTouch and
  ''' endTouch. The internal thickness chosen first is used by the primary glass and the spacer
  ''' glass. The exterior step uses ExteriorGrilles.BarThickness instead of BarThickness.
  ''' JoineryType is only read here.
  ''' </summary>
  Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    ' -1 marks "no internal thickness". Every later internal step checks for a value above zero,
    ' so a zero or negative InternalGrilles.BarThickness leaves the internal overloads unused.
    Dim InternalBarThickness As Single = -1.0!
    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      InternalBarThickness = JoineryType.InternalGrilles.BarThickness

      'check for exact match of checkrail thickness, then internal checkrail thickness overrides AD value
      If JoineryType.HasCheckrail And Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0.0! Then
        ' The checkrail test only runs when InternalGrilles.BarThickness is already positive. It
        ' compares within 0.0001 to absorb Single rounding. For example, with BarThickness 1.5,
        ' CheckrailThickness 1.5, internal 0.75 and checkrail-internal 1.25, the result is 1.25.
        ' With BarThickness 1.5 and CheckrailThickness 2.0, it stays 0.75.
        InternalBarThickness = JoineryType.InternalGrilles.CheckRailBarThickness
      End If
    End If

    ' The seven-argument overload gives the primary glass the internal thickness as well as the
    ' visible one. Without an internal thickness, the six-argument overload is used.
    If InternalBarThickness > 0.0! Then
      oGB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, InternalBarThickness)
    Else
      oGB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
    End If

    ' The surround glass is always called with the visible BarThickness and the original touch
    ' objects. Its main segments take priority over the primary glass's.
    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
      ' An empty surround result keeps the primary glass's GrilleBarSegments, so a surround that
      ' produces no geometry does not blank the bar.
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
      End If
    End If

    ' Internal cut-length geometry needs both a positive internal thickness and DrawToCutLength.
    ' With either missing, GrilleBarSegmentsInternal stays as the primary glass produced it.
    If InternalBarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        ' This first spacer result, clipped against the touch objects as given, is kept only if
        ' the touch objects cannot be turned into GrilleBars below.
        oTemp = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, InternalBarThickness)
        Dim maxGB As New GrilleBar
        Dim minGB As New GrilleBar
        ' The touching bars are cloned, and each clone's main segment list is replaced by its
        ' internal list. The spacer glass then clips this bar against the neighbours' internal
        ' outlines rather than their visible ones. The swap is made on the CloneMe results, not on
        ' startTouch or endTouch.
        Try
          maxGB = DirectCast(startTouch, GrilleBar).CloneMe()
          maxGB.GrilleBarSegments = maxGB.GrilleBarSegmentsInternal
          minGB = DirectCast(endTouch, GrilleBar).CloneMe()
          minGB.GrilleBarSegments = minGB.GrilleBarSegmentsInternal
        Catch
          ' A touch object that is Nothing or is not a GrilleBar makes the cast or the CloneMe
          ' call throw. Both clones are then cleared, so a pair with only one good side is not
          ' used.
          maxGB = Nothing
          minGB = Nothing
        End Try
        ' Only when both clones exist is the spacer glass called again with them. That result
        ' replaces the one from above.
        If Not IsNothing(maxGB) And Not IsNothing(minGB) Then
          oTemp = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, maxGB, minGB, InternalBarThickness)
        End If
        ' Only the spacer's internal list is taken. Its main and air-space lists are ignored.
        If oTemp.GrilleBarSegmentsInternal.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegmentsInternal
        End If
      End If
    End If

    'we are over riding, drawing internal grilles based on internal frame width. use air space grilles for exterior grilles bar
    'drawing. of course could still use internal grilles if internal/exterior have same bar thickness
    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      ' Exterior bars come from the exterior glass only when DrawToCutLength is set and that glass
      ' exists. Otherwise the primary glass is reused with the exterior thickness.
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        ' As in the internal step, this first result is the fallback. The clones below swap each
        ' touching bar's main list for its air-space list before the second call.
        oTemp = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
        Dim maxGB As New GrilleBar
        Dim minGB As New GrilleBar
        Try
          maxGB = DirectCast(startTouch, GrilleBar).CloneMe()
          maxGB.GrilleBarSegments = maxGB.GrilleBarSegmentsAirSpace
          minGB = DirectCast(endTouch, GrilleBar).CloneMe()
          minGB.GrilleBarSegments = minGB.GrilleBarSegmentsAirSpace
        Catch
          maxGB = Nothing
          minGB = Nothing
        End Try
        If Not IsNothing(maxGB) And Not IsNothing(minGB) Then
          oTemp = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, maxGB, minGB)
        End If
      Else
        ' Here the touch objects are passed unchanged, so the exterior bar is clipped against the
        ' neighbours' main segments.
        oTemp = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
      End If
      ' The exterior result's main list becomes this bar's air-space list. When it is empty, the
      ' air-space list from the primary glass is kept.
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    GetLineGrilleBar = oGB

  End Function

  ''' <summary>
  ''' Arc bar of the given radius around (CenterX, CenterY) starting at startAngle, with no touch
  ''' objects. It follows the same layering as the straight bar, but it has no checkrail override
  ''' and no clone step. The spacer and exterior glasses are each called once.
  ''' </summary>
  Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, _
                                     ByVal startAngle As Single, _
                                     ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                     ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    ' Here the raw InternalGrilles.BarThickness is used directly. Only the straight bar
    ' substitutes the checkrail-internal thickness.
    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      oGB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
    Else
      oGB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
    End If

    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
  End If
    End If

    ' The spacer glass receives both the visible and the internal thickness. Only its internal
    ' list is copied back.
    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        oTemp = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalGrilles.BarThickness)
        If oTemp.GrilleBarSegmentsInternal.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegmentsInternal
        End If
      End If
    End If

    'we are over riding, drawing internal grilles based on internal frame width. use air space grilles for exterior grilles bar
    'drawing. of course could still use internal grilles if internal/exterior have same bar thickness
    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      ' Without touch objects there is nothing to clip against air-space outlines, so one exterior
      ' call is enough.
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        oTemp = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
      Else
        oTemp = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness)
      End If
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    GetRadiusGrilleBar = oGB
  End Function

  ''' <summary>
  ''' Arc bar clipped by a single touching object. The Boolean startTouch is passed through to the
  ''' Glass overloads along with touchObject. Only one clone is made, so unlike the two-touch
  ''' methods the retry depends on that single object alone.
  ''' </summary>
  Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, _
                                     ByVal startAngle As Single, _
                                     ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal touchObject As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                     ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      ' startTouch and touchObject go to every Glass call unchanged, except the retries below that
      ' substitute the clone.
      oGB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
    Else
      oGB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
    End If

    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
  End If
    End If

    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        oTemp = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalGrilles.BarThickness)
        Dim rbTouch As New GrilleBar
        Try
          ' The clone's main list is replaced by its internal list before the second spacer call.
          ' A touchObject that is Nothing or not a GrilleBar throws here and leaves the first
          ' spacer result in place.
          rbTouch = DirectCast(touchObject, GrilleBar).CloneMe()
          rbTouch.GrilleBarSegments = rbTouch.GrilleBarSegmentsInternal
        Catch
          rbTouch = Nothing
        End Try
        If Not IsNothing(rbTouch) Then
          ' This second result, clipped against the neighbour's internal outline, replaces the
          ' first spacer result before its internal list is copied.
          oTemp = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, rbTouch, JoineryType.InternalGrilles.BarThickness)
        End If
        If oTemp.GrilleBarSegmentsInternal.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegmentsInternal
        End If
      End If
    End If

    'we are over riding, drawing internal grilles based on internal frame width. use air space grilles for exterior grilles bar
    'drawing. of course could still use internal grilles if internal/exterior have same bar thickness
    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        ' First exterior result, clipped against touchObject as given. The retry below uses a
        ' clone whose main list has been swapped for its air-space list.
        oTemp = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
        Dim rbTouch As New GrilleBar
        Try
          rbTouch = DirectCast(touchObject, GrilleBar).CloneMe()
          rbTouch.GrilleBarSegments = rbTouch.GrilleBarSegmentsAirSpace
        Catch
          rbTouch = Nothing
        End Try
        If Not IsNothing(rbTouch) Then
          oTemp = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, rbTouch)
        End If
      Else
        oTemp = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, touchObject)
      End If
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    GetRadiusGrilleBar = oGB
  End Function

  ''' <summary>
  ''' Arc bar clipped between two touching objects. Apart from calling the radius overloads of
  ''' Glass, it follows the same steps as the straight bar, including both clone retries. It has no
  ''' checkrail override.
  ''' </summary>
  Public Function GetRadiusGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, _
                                     ByVal startAngle As Single, _
                                     ByVal BarThickness As Single, ByVal startTouch As Object, _
                                     ByVal endTouch As Object, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                     ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      oGB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
    Else
      oGB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
    End If

    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
  End If
    End If

    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        oTemp = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalGrilles.BarThickness)
        Dim maxGB As New GrilleBar
        Dim minGB As New GrilleBar
        Try
          ' Both neighbours must clone successfully, or the spacer result computed with the
          ' original touches is kept.
          maxGB = DirectCast(startTouch, GrilleBar).CloneMe()
          maxGB.GrilleBarSegments = maxGB.GrilleBarSegmentsInternal
          minGB = DirectCast(endTouch, GrilleBar).CloneMe()
          minGB.GrilleBarSegments = minGB.GrilleBarSegmentsInternal
        Catch
          maxGB = Nothing
          minGB = Nothing
        End Try
        If Not IsNothing(maxGB) And Not IsNothing(minGB) Then
          oTemp = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, maxGB, minGB, JoineryType.InternalGrilles.BarThickness)
        End If
        If oTemp.GrilleBarSegmentsInternal.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegmentsInternal
        End If
      End If
    End If

    'we are over riding, drawing internal grilles based on internal frame width. use air space grilles for exterior grilles bar
    'drawing. of course could still use internal grilles if internal/exterior have same bar thickness
    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        oTemp = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
        Dim maxGB As New GrilleBar
        Dim minGB As New GrilleBar
        Try
          maxGB = DirectCast(startTouch, GrilleBar).CloneMe()
          maxGB.GrilleBarSegments = maxGB.GrilleBarSegmentsAirSpace
          minGB = DirectCast(endTouch, GrilleBar).CloneMe()
          minGB.GrilleBarSegments = minGB.GrilleBarSegmentsAirSpace
        Catch
          maxGB = Nothing
          minGB = Nothing
        End Try
        If Not IsNothing(maxGB) And Not IsNothing(minGB) Then
          oTemp = JoineryType.ExteriorGrilles.Glass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, maxGB, minGB)
        End If
      Else
        oTemp = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
      End If
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    GetRadiusGrilleBar = oGB
  End Function

  ''' <summary>
  ''' Complete circle bar. It layers like the arc without touches, then trims radius segments whose
  ''' end angle runs past the limit below, in every segment list of the result.
  ''' </summary>
  Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, ByVal CenterY As Single, ByVal radius As Single, _
                                         ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                         ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      oGB = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
    Else
      oGB = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
    End If

    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
  End If
    End If

    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        oTemp = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalGrilles.BarThickness)
        If oTemp.GrilleBarSegmentsInternal.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegmentsInternal
        End If
      End If
    End If

    'we are over riding, drawing internal grilles based on internal frame width. use air space grilles for exterior grilles bar
    'drawing. of course could still use internal grilles if internal/exterior have same bar thickness
    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        oTemp = JoineryType.ExteriorGrilles.Glass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
      Else
        oTemp = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, JoineryType.ExteriorGrilles.BarThickness)
      End If
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    ''Special fix for cases where gb.endangle calculates to 6.2815+, radian value over 360 degree
    ''as gb.startangle = 0.0 and gb.endangle calculates to 6.28144(say +).
    ''This will result in overlap that looks visually bad in drafting
    'Reset gb.endangle to 6.28144 if gb.endangle is computed as 6.2815+. WR 73453
    Dim iIndex As Integer
    Dim rs As ISegment
    Dim rs1 As RadiusSegment
    Dim oSL As SegmentList
    If Not oGB.GrilleBarSegments Is Nothing Then
      ' The four passes visit the main, air-space, BOM and internal lists in turn. A list that is
      ' Nothing is skipped. The whole trim is skipped when the main list is Nothing, even if the
      ' other lists exist.
      For iIndex = 0 To 3
        oSL = Nothing
        If iIndex = 0 Then
          oSL = oGB.GrilleBarSegments
        ElseIf iIndex = 1 Then
          oSL = oGB.GrilleBarSegmentsAirSpace
        ElseIf iIndex = 2 Then
          oSL = oGB.GrilleBarSegmentsForBOM
        ElseIf iIndex = 3 Then
          oSL = oGB.GrilleBarSegmentsInternal
        End If
        If Not oSL Is Nothing Then
          For Each rs In oSL
            If rs.SegmentType = SegmentTypes.Radius Then
              rs1 = DirectCast(rs, RadiusSegment)
              ' Clamps in place. An end angle of 6.2830 becomes 6.28144, while 6.2800 is left
              ' alone. Only segments whose SegmentType is Radius are touched, and start angles are
              ' never changed.
              If rs1.EndAngle >= 6.28144! Then
                rs1.EndAngle = 6.28144!
              End If
            End If
          Next
        End If
      Next
    End If

    Return oGB
  End Function

  ''' <summary>
  ''' Straight bar between two explicit points rather than a point and angle. The layering matches
  ''' the arc without touches, and the draw extents are fixed to the input points.
  ''' </summary>
  Public Function GetGenericLineGrilleBar(ByVal startX As Single, ByVal startY As Single, _
                                          ByVal endX As Single, ByVal endY As Single, _
                                          ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                          ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      oGB = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
    Else
      oGB = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
    End If
    ' The draw extents are set from the inputs right after the primary call. The later steps
    ' replace only segment lists, so these extents stay as the input points.
    oGB.DrawStartX = startX
    oGB.DrawStartY = startY
    oGB.DrawEndX = endX
    oGB.DrawEndY = endY

    ' The surround glass is given the visible BarThickness. Only its main list is used.
    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
  End If
    End If

    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        oTemp = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalGrilles.BarThickness)
        If oTemp.GrilleBarSegmentsInternal.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegmentsInternal
        End If
      End If
    End If

    'we are over riding, drawing internal grilles based on internal frame width. use air space grilles for exterior grilles bar
    'drawing. of course could still use internal grilles if internal/exterior have same bar thickness
    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        oTemp = JoineryType.ExteriorGrilles.Glass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
      Else
        oTemp = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, JoineryType.ExteriorGrilles.BarThickness)
      End If
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    GetGenericLineGrilleBar = oGB
  End Function

  ''' <summary>
  ''' Scallop arc of the given radius from (startX, startY) to (endX, endY). Unlike the other
  ''' shapes, the Glass scallop call takes a single thickness. So the internal outline is built by a
  ''' second call at the internal thickness, and its main list is stored as the internal list.
  ''' </summary>
  Public Function GetScallopGrilleBar(ByVal startX As Single, ByVal startY As Single, _
                                      ByVal endX As Single, ByVal endY As Single, ByVal radius As Single, _
                                      ByVal barThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                      ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

    Dim oGB As GrilleBar
    Dim oTemp As GrilleBar

    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      oGB = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
      ' The primary glass is called again with the internal thickness in place of the visible one.
      ' This gives an internal list even when the spacer step below does not run.
      Dim oTempGrid As GrilleBar = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
      oGB.GrilleBarSegmentsInternal = oTempGrid.GrilleBarSegments
    Else
      oGB = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
    End If

    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegments = oTemp.GrilleBarSegments
  End If
    End If

    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        ' The spacer glass also takes only the internal thickness. Its main list, not its internal
        ' list, replaces this bar's internal segments when non-empty.
        oTemp = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalGrilles.BarThickness)
        If oTemp.GrilleBarSegments.Count > 0 Then
          oGB.GrilleBarSegmentsInternal = oTemp.GrilleBarSegments
        End If
      End If
    End If

    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        oTemp = JoineryType.ExteriorGrilles.Glass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
      Else
        oTemp = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.ExteriorGrilles.BarThickness)
      End If
      If oTemp.GrilleBarSegments.Count > 0 Then
        oGB.GrilleBarSegmentsAirSpace = oTemp.GrilleBarSegments
      End If
    End If

    GetScallopGrilleBar = oGB
  End Function

  ''' <summary>
  ''' Gothic arch bars returned as a list, one GrilleBar per arc piece. Each layer is merged index
  ''' by index, only when the layer's list has the same count as the primary list. At the end, each
  ''' bar's draw points are converted to a start angle and a sweep for later processing.
  ''' </summary>
  Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, _
                                     ByVal centerX As Single, ByVal centerY As Single, _
                                     ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, _
                                     ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                     ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBarList

    'there is another way to do this, by converting to radial grilles, but there is no need to add this overhead.
    Dim i As Integer
    Dim gb As GrilleBar
    Dim oGL As GrilleBarList
    'default to interior width grilles, then over ride drawing for exterior grilles bar

    Dim oTemp, oTempArc As GrilleBarList

    If JoineryType.InternalGrilles.BarThickness > 0.0! Then
      oGL = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
      ' The second primary call at the internal thickness supplies each piece's internal outline.
      ' Its main segments become the internal list of the piece at the same index.
      oTempArc = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
      'might have Arch mitres
      If oGL.Count = oTempArc.Count Then
        For i = 0 To oTempArc.Count - 1
          oGL(i).GrilleBarSegmentsInternal = oTempArc(i).GrilleBarSegments
        Next
      End If
    Else
      oGL = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
    End If

    If Not oSurroundGlass Is Nothing Then
      oTemp = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
      'might have Arch mitres
      If oGL.Count = oTemp.Count Then
        ' Pieces are matched by position. If the surround glass yields a different number of
        ' pieces, the whole surround layer is dropped.
        For i = 0 To oTemp.Count - 1
          If oTemp(i).GrilleBarSegments.Count > 0 Then
            ' A piece with non-empty surround segments takes both those segments and the
            ' surround's draw start and end points. The final angle conversion then measures the
            ' surround's extents for that piece.
            oGL(i).GrilleBarSegments = oTemp(i).GrilleBarSegments
            'for arch mitres, we will set the begin draw and end draw
            'replace gb.drawendx and gb.drawstartx that are set in GetRadiusGrilleBar
            oGL(i).DrawStartY = oTemp(i).DrawStartY
            oGL(i).DrawEndY = oTemp(i).DrawEndY
            oGL(i).DrawStartX = oTemp(i).DrawStartX
            oGL(i).DrawEndX = oTemp(i).DrawEndX
          End If
        Next
      End If
    End If

    ' As in the straight bar, spacer geometry needs a positive internal thickness and
    ' DrawToCutLength. Here the spacer's main list fills the internal list piece by piece.
    If JoineryType.InternalGrilles.BarThickness > 0.0 And JoineryType.InternalGrilles.DrawToCutLength Then
      If Not oSpacerGlass Is Nothing Then
        oTemp = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType)
        If oGL.Count = oTemp.Count Then
          For i = 0 To oTemp.Count - 1
            If oTemp(i).GrilleBarSegments.Count > 0 Then
              oGL(i).GrilleBarSegmentsInternal = oTemp(i).GrilleBarSegments
            End If
          Next
        End If
      End If
    End If

    If JoineryType.ExteriorGrilles.DrawGrilleBars Then
      If JoineryType.ExteriorGrilles.DrawToCutLength And Not (JoineryType.ExteriorGrilles.Glass Is Nothing) Then
        oTemp = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
      Else
        oTemp = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
      End If
      ' A count mismatch leaves every piece with the air-space list from the primary glass. Empty
      ' exterior pieces are skipped one by one.
      If oGL.Count = oTemp.Count Then
        For i = 0 To oTemp.Count - 1
          If oTemp(i).GrilleBarSegments.Count > 0 Then
            oGL(i).GrilleBarSegmentsAirSpace = oTemp(i).GrilleBarSegments
          End If
        Next
      End If
    End If

    'convert gl.drawstart and gb.drawend X and Y to start and end radius
    'to make the processing of grilles same as in radial grilles.
    Dim dStart As Double
    Dim dEnd As Double
    ' Runs over every piece, including those that no layer updated, using whichever draw points
    ' each piece ended up with.
    For Each gb In oGL
      dStart = GetAngle(gb.CenterX, gb.CenterY, gb.DrawStartX, gb.DrawStartY)
      dEnd = GetAngle(gb.CenterX, gb.CenterY, gb.DrawEndX, gb.DrawEndY)
      gb.StartRad = CType(dStart, Single)
      ' EndRad holds the sweep, not the end angle. With a start of 0.5 and an end of 2.0 from
      ' GetAngle, StartRad is 0.5 and EndRad is 1.5. No wrap is applied, so an end angle below the
      ' start gives a negative value.
      gb.EndRad = CType(dEnd - dStart, Single)
    Next

    Return oGL
  End Function

End Class 'GP13
