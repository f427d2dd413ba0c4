' Works out the geometry a window drawing needs from its outline segments. One routine tags each
' segment of a shape as left side, head, right side or sill, chosen by the window type, the number
' of segments and, for some shapes, which way the shape faces. Another walks a segment list to
' find its outer bounding box, taking lines by their end points and arcs through
' GetArcWidthHeight. A third fills grille settings with fixed drawing defaults. The routines share
' no fields and can be called in any order.
Option Strict Off
Option Explicit On
Imports System.Math
Imports WeltaRia.WindowDrawing_Helper
Imports WeltaRia.LineExtensions
Imports WeltaRia.ShapeExtensions
Imports System.Drawing.Drawing2D
Imports ZALDETIA.PART1.PK1
Imports PK20.PART1.PK1
Imports PK150.PART1.PK1
Imports PK200.PART1.PK1
Imports PK3.PART1.PK1
Imports RC.PART1.PK1
Imports WeltaRia.CADConstants

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Returns one CompSegment per segment, in list order, so the tagging relies on the list
    ''' running round the outline the way each case expects; a four-segment gable, for example, must
    ''' come as left side, head, right side, then sill. Any shape or count not listed leaves every
    ''' Orientation at its default value. An empty list yields an empty array, because Comp(-1)
    ''' declares zero elements.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As WeltaRia.SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()

        '--Set the left, head and right segments for the different window shapes--
        Dim Comp(oSegList.Count - 1) As CompSegment
        Dim vSeg As ISegment
        Dim iIndex As Integer

        'add them to the array
        iIndex = 0
        ' Copies each segment into the slot with the same position; iIndex supplies the position
        ' because For Each gives no index.
        For Each vSeg In oSegList
            Comp(iIndex).Seg = vSeg
            iIndex += 1
        Next

        Select Case SegShape
            Case WindowTypes.GABLE, WindowTypes.FULL_ARCH, WindowTypes.HALF_ARCH, _
                 WindowTypes.MEDProscenium, WindowTypes.LGEProscenium, WindowTypes.PEAK, WindowTypes.OVERLAY_GABLE, WindowTypes.OVERLAY_HALF_ARCH, WindowTypes.MARK_III_RADIUS
                ' UBound is the segment count minus one, so Case 3 means four segments. With three
                ' segments (Case 2) one upright side is absent and the facing decides which:
                ' facing Right gives head, right side, sill, and any other facing gives left side,
                ' head, sill.
                Select Case UBound(Comp)
                    Case 3
                        'left/head/right/sill
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.RightSide
                        Comp(3).Orientation = CSOrientation.Sill
                    Case 2
                        If ShapeFacing = FacingTypes.Right Then
                            Comp(0).Orientation = CSOrientation.Head
                            Comp(1).Orientation = CSOrientation.RightSide
                            Comp(2).Orientation = CSOrientation.Sill
                        Else
                            Comp(0).Orientation = CSOrientation.LeftSide
                            Comp(1).Orientation = CSOrientation.Head
                            Comp(2).Orientation = CSOrientation.Sill
                        End If
                    Case 1
                        'head/sill
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Sill
                End Select

            ' Five segments: both middle roof segments are tagged Head, with a side at each end
            ' and the sill last.
            Case WindowTypes.DOGHOUSE
                Select Case UBound(Comp)
                    Case 4
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.RightSide
                        Comp(4).Orientation = CSOrientation.Sill
                End Select
            ' Six segments: the three middle segments all count as Head between the two sides.
            Case WindowTypes.OPERA_HOUSE
                Select Case UBound(Comp)
                    Case 5
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.Head
                        Comp(4).Orientation = CSOrientation.RightSide
                        Comp(5).Orientation = CSOrientation.Sill
                End Select
            ' Four segments with no upright sides: three Head segments, then the sill.
            Case WindowTypes.PYRAMID
                Select Case UBound(Comp)
                    Case 3
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.CENTER_CIRCLE
                Select Case UBound(Comp)
                    Case 5
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.Head
                        Comp(4).Orientation = CSOrientation.RightSide
                        Comp(5).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.STUDIO
                Select Case UBound(Comp)
                    Case 1
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Sill
                End Select
            ' These shapes tag every segment Head whatever the count, so no Sill is set for them.
            Case WindowTypes.EXPRESS_PYRAMID, WindowTypes.OVERLAY_PYRAMID, WindowTypes.TRAP, WindowTypes.UPPER_HALF_ROUND
                For iIndex = 0 To UBound(Comp)
                    Comp(iIndex).Orientation = CSOrientation.Head
                Next iIndex
            Case WindowTypes.FeatherLite
                Select Case UBound(Comp)
                    Case 2
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.MARKIII_13PANEL
                Select Case UBound(Comp)
                    Case 4
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.RightSide
                        Comp(4).Orientation = CSOrientation.Sill
                End Select
            ' Four segments are tagged like a gable; two segments become head then sill.
            Case WindowTypes.CIRCLE
                Select Case UBound(Comp)
                    Case 3
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.RightSide
                        Comp(3).Orientation = CSOrientation.Sill
                    Case 1
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.TMP_LANDSCAPE
                Select Case UBound(Comp)
                    Case 2
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.HALF_CIRCLE
                Select Case UBound(Comp)
                    Case 4
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.RightSide
                        Comp(4).Orientation = CSOrientation.Sill
                End Select
            ' With four segments, facing Right gives head, head, right side, and any other facing
            ' gives left side, head, head; in both cases the last segment is the sill.
            Case WindowTypes.FOLLOW_LINE
                Select Case UBound(Comp)
                    Case 3
                        If ShapeFacing = FacingTypes.Right Then
                            Comp(0).Orientation = CSOrientation.Head
                            Comp(1).Orientation = CSOrientation.Head
                            Comp(2).Orientation = CSOrientation.RightSide
                        Else
                            Comp(0).Orientation = CSOrientation.LeftSide
                            Comp(1).Orientation = CSOrientation.Head
                            Comp(2).Orientation = CSOrientation.Head
                        End If
                        Comp(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.LANCET
                Select Case UBound(Comp)
                    Case 4
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.RightSide
                        Comp(4).Orientation = CSOrientation.Sill
                End Select
            ' Three segments with one upright side. As with FOLLOW_LINE, Right facing puts the
            ' side after the head, and the sill stays last.
            Case WindowTypes.ELYSE, WindowTypes.OVERLAY_ELYSE
                Select Case UBound(Comp)
                    Case 2
                        If ShapeFacing = FacingTypes.Right Then
                            Comp(0).Orientation = CSOrientation.Head
                            Comp(1).Orientation = CSOrientation.RightSide
                        Else
                            Comp(0).Orientation = CSOrientation.LeftSide
                            Comp(1).Orientation = CSOrientation.Head
                        End If
                        Comp(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.LYRIC
                Select Case UBound(Comp)
                    Case 3
                        Comp(0).Orientation = CSOrientation.LeftSide
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.RightSide
                        Comp(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.EASEL
                Select Case UBound(Comp)
                    Case 2
                        If ShapeFacing = FacingTypes.Right Then
                            Comp(0).Orientation = CSOrientation.Head
                            Comp(1).Orientation = CSOrientation.RightSide
                        Else
                            Comp(0).Orientation = CSOrientation.LeftSide
                            Comp(1).Orientation = CSOrientation.Head
                        End If
                        Comp(2).Orientation = CSOrientation.Sill
                End Select
            ' All four segments are tagged Head, so a UDT outline gets no Sill entry.
            Case WindowTypes.UDT
                Select Case UBound(Comp)
                    Case 3
                        Comp(0).Orientation = CSOrientation.Head
                        Comp(1).Orientation = CSOrientation.Head
                        Comp(2).Orientation = CSOrientation.Head
                        Comp(3).Orientation = CSOrientation.Head
                End Select

        End Select

        Return Comp
    End Function

    ''' <summary>
    ''' Returns the outer bounding box of SegList through the ByRef arguments: the smallest X and Y
    ''' become the start, and width and height are the spans to the largest X and Y. A larger Y is
    ''' treated as further down, hence the name sngBottom. An empty list leaves all four outputs at
    ''' zero.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, ByRef sngWidth As Single, ByRef sngHeight As Single)
        'used for get the outside wood dimensions of the cutx and Adjx

        'Both eArc and LineSegments are handled, including the eArc segments
        'of a window shape like a radius.

        Dim sngRight As Single
        Dim sngBottom As Single
        Dim oSeg As ISegment
        Dim oLine As LineSegment
        Dim oArc As RadiusSegment
        Dim sngEL_X, sngEL_Y, sngEA_X, sngEA_Y As Single
        Dim rb As RadiusBox

        sngStartX = 0
        sngStartY = 0

        'sngBottom = Outside bottom of the window
        'sngRight = Outside Right of the window.
        sngRight = 0
        sngBottom = 0

        '***** Ignore the window location. It has already been accounted for here.
        '***** Just find the outside dimensions of the SegList

        For Each oSeg In SegList
            If oSeg.SegmentType = SegmentTypes.eLine Then
                ' Option Strict Off lets the ISegment be assigned straight to the concrete type
                ' here. Any segment whose type is not eLine goes to the Else branch, where it must
                ' be a RadiusSegment for that conversion to succeed.
                oLine = oSeg
                sngEL_X = oLine.StartX
                sngEL_Y = oLine.StartY
                sngEA_X = oLine.EndX
                sngEA_Y = oLine.EndY
            Else
                oArc = oSeg
                ' An arc adds only the two points of the RadiusBox that GetArcWidthHeight returns
                ' for its centre, radius and angles. The box therefore covers whatever extent
                ' those two points give.
                rb = GetArcWidthHeight(oArc.CenterX, oArc.CenterY, oArc.Radius, oArc.StartAngle, oArc.EndAngle)
                sngEL_X = rb.StartPoint.X
                sngEL_Y = rb.StartPoint.Y
                sngEA_X = rb.EndPoint.X
                sngEA_Y = rb.EndPoint.Y
            End If


            'The initial values for sngStartX, sngStartY, sngRight & sngBottom are all
            'set as ZERO. While they are all still zero, they are taken from the current
            'segment's start and end points.

            If sngStartX = 0 And sngStartY = 0 And sngRight = 0 And sngBottom = 0 Then
                sngStartX = sngEL_X
                sngStartY = sngEL_Y
                sngRight = sngEA_X
                sngBottom = sngEA_Y
            End If

            ' Worked example: a first line from (2,3) to (12,3) seeds start (2,3), right 12 and
            ' bottom 3. A second line from (12,3) to (12,30) only raises bottom to 30, giving
            ' width 10 and height 27. Both ends are tested because a segment may run right to left
            ' or bottom to top.
            If sngStartX > sngEL_X Then
                sngStartX = sngEL_X
            End If

            If sngStartX > sngEA_X Then
                sngStartX = sngEA_X
            End If

            'Set largest Y
            If sngBottom < sngEL_Y Then
                sngBottom = sngEL_Y
            End If

            If sngBottom < sngEA_Y Then
                sngBottom = sngEA_Y
            End If

            'Set widest X
            If sngRight < sngEL_X Then
                sngRight = sngEL_X
            End If

            If sngRight < sngEA_X Then
                sngRight = sngEA_X
            End If

            'Set smallest Y
            If sngStartY > sngEL_Y Then
                sngStartY = sngEL_Y
            End If
            If sngStartY > sngEA_Y Then
                sngStartY = sngEA_Y
            End If

        Next

        ' Width and height are spans between the extremes, so a list holding one horizontal line
        ' gives a height of zero.
        sngWidth = sngRight - sngStartX
        sngHeight = sngBottom - sngStartY


    End Sub

    ''' <summary>
    ''' Writes fixed grille defaults into Settings, so every call produces the same settings
    ''' whatever window, glass or BOM type is passed. The coping offset and the glass-based flag are
    ''' set on InternalGrilles before the drawing settings are built.
    ''' </summary>
    Private Sub GetGrilleAppSettings(ByVal oWindow As Window, ByVal oGlass As Glass, ByRef Settings As UnitsGrillesSettings, ByVal GrilleBOMType As GrilleBOMTypes)

        'all Units settings
        Settings.InternalGrilles.Coping_Offset_4_Sides = 0.4375
        Settings.InternalGrilles.Glass_Based = True
        Settings.InternalGrilles.HasGrilles = True

        Dim GrillesSettings As New DrawingDimensionProperties
        ' A single dimension-properties entry: grille dimensions are measured from bar ends and
        ' notched at the bar centre. They are drawn as continuous plus baseline on the "Grille
        ' Dimensions" layer, with spoke lengths shown and cut angles and radius dimensions left
        ' out.
        With GrillesSettings
            .DimensionStartPoint = DrawingDimensionProperties.DimensionStartPointEnum.End_Of_Bar
            .DrawCutAngles = False
            .DrawGrilleDimensions = True
            .DrawSpokeLengths = True
            .GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline
            .LayerName = "Grille Dimensions"
            .NotchLocation = DrawingDimensionProperties.NotchLocationEnum.Center_Of_Bar
            .RadiusDimensionLocation = DrawingDimensionProperties.RadiusDimensionLocationEnum.None

        End With
        ' A new collection replaces any existing one, so Settings ends with exactly this one
        ' entry.
        Settings.InternalGrilles.GrilleDrawingSettings = New DrawingDimensionPropertiesCollection
        Settings.InternalGrilles.GrilleDrawingSettings.Add(GrillesSettings)
    End Sub

    Private Sub ReportGrilleLimitations(ByRef oW As Window, ByVal oGlass As Glass, ByVal GlassNum As Integer, _
                                        ByVal GBBom() As GrilleBarBom, ByVal SurroundBom() As GrilleBarBom, ByVal GrilleLocation As GATypes, _
                                        ByVal GrilleSettings As GrilleSettings)

    End Sub

    Private Sub GrilleShippingFilter_BasedOnBOM(ByRef oWindow As Window, ByVal oGlass As Glass, ByVal GlassNum As Integer, _
                                  ByVal GBBom() As GrilleBarBom, ByVal SurroundBom() As GrilleBarBom, ByVal GrilleLocation As GATypes, _
                                  ByVal GrilleSettings As GrilleSettings)

    End Sub

End Class
