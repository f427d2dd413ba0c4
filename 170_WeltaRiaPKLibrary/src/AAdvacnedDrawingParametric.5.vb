' Rebuilds this drawing's component collection as a closed outline of lines and arcs for the
' chosen shape, using the StartX, StartY, Width, Height, ShortSide, HeadLength, Radius and Facing
' values already set on the object. It first clears oComponents and checks which measurements the
' shape needs, raising OnDefaultPropertyRequested once to fill any gaps before giving up. Many
' simpler shapes are then built inline; each side after the first is created from the last
' component added, so the order of the Add calls fixes how sides link up. The other shapes are
' handed to GC_ members, and RecalcuatePropertiesFromComponents then refreshes the overall
' properties from whatever components exist.
Option Strict Off
Option Explicit On
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged
#Region " Generate From Shape Method "

    ''' <summary>
    ''' Method 'GenerateComponentsFromShape'. Completely clears the
    ''' components collection and creates lines and arcs to outline the
    ''' specified shape defined by the 'SourceShape' passed.
    ''' </summary>
    ''' <remarks>Be sure to reset facing or any other properties
    ''' that have been previously set.
    '''
    ''' This method ASSUMES that you have NOT specified other
    ''' critical parameters of this shape
    ''' such as clip dimension or others. if specified these
    ''' parameters will ALSO be incorporated into the shape
    ''' upon generation.
    '''
    ''' The method does NOT prepare any special geometry.</remarks>
    Public Overridable Function GenerateComponentsFromShape(ByVal SourceShape As ExtendedShapes) As Boolean
        ' Scratch values shared by the inline branches. Each branch that reads one assigns it
        ' first, so nothing carries from one shape to another.
        Dim Ds As Double
        Dim B1 As Double, B2 As Double, B1Cos As Double
        Dim SD As Double, ED As Double
        ' SelKey, A, SD and ED hold arc angles, and are used only by the extended ogee eyebrow
        ' branch.
        Dim SelKey As Double
        Dim A As Double
        Dim C As Double
        ' Step1 and Step2 are the vertical and horizontal straight-side lengths of the octagon,
        ' and C is its corner inset.
        Dim Step1, Step2 As Double
        Dim NewRadiusLine As RadiusComponent
        ' For the ogee eyebrow these are the centres of the left, middle and right arcs.
        Dim M_PointHelper, M_PointHelper2, C_PointHelper As PointD
        Dim M_VectorComponent As VectorComponent

        'Determines if the shape generated was succesful
        Dim Successful As Boolean = True

        'Clear the components collection 
        Me.oComponents.Clear()

        'Presently check to see if the shape can be modeled,
        'given what has been provided.
        Dim ExActualMeasuredDimensions As List(Of ExtendedMeasurementTypes)
        ' The collection was cleared above, so any False return from here on leaves this object
        ' with no components. The measurement types this shape needs are fetched and then filtered
        ' down to the ones still unavailable.
        Dim Return1 As List(Of ExtendedMeasurementTypes) = Me.GetMeasurementTypesForShape(SourceShape)

        'we must now check to see if the above dimensions acquired 
        'are valid or not... 
        ExActualMeasuredDimensions = GetUnavailableDimensionsList(Return1)

        'Check to see if any of the necessary measurements are missing.
        If ExActualMeasuredDimensions.Count > 0 Then
            ' Listeners get exactly one chance to supply the missing values. The list is then
            ' rebuilt from the same Return1, so only values that are still missing after the
            ' request cause failure. There is no retry loop.
            Me.OnDefaultPropertyRequested(ExActualMeasuredDimensions.ToArray)
            ExActualMeasuredDimensions = GetUnavailableDimensionsList(Return1)
            If ExActualMeasuredDimensions.Count > 0 Then
                ' Returning here skips RecalcuatePropertiesFromComponents, so derived overall
                ' properties keep their earlier values while the collection is empty.
                Return False
            End If
        End If

        'Now checks have been made, try to create the shape

        With SourceShape
            ' Branches are tested in order by enum equality, and the first match wins. Later
            ' branches that repeat an earlier value are never reached.
            If .Equals(ExtendedShapes.Rectangle) OrElse _
               .Equals(ExtendedShapes.StandardRect) Then                        '####################RECTANGLE

                ' The outline runs up the left side, across the head, down the right side and back
                ' along the sill to the start point, so the loop closes on itself.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                ' The head's end X is StartX + (Width − (previous end X − StartX)). The previous
                ' end X equals StartX, so this is StartX + Width. For example, with StartX 10 and
                ' Width 30: 10 + (30 − 0) = 40.
                Me.oComponents.Add(New LineComponent(New PointD(oComponents.Item(oComponents.Count - 1).EndPoint.X, oComponents.Item(oComponents.Count - 1).EndPoint.Y), New PointD(Me.StartX + (Me.Width - (oComponents.Item(oComponents.Count - 1).EndPoint.X - Me.StartX)), StartY + Height), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(New PointD(oComponents.Item(oComponents.Count - 1).EndPoint.X, oComponents.Item(oComponents.Count - 1).EndPoint.Y), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(New PointD(oComponents.Item(oComponents.Count - 1).EndPoint.X, oComponents.Item(oComponents.Count - 1).EndPoint.Y), New PointD(StartX, StartY), ComponentLocations.Sill))

            ElseIf .Equals(ExtendedShapes.RightTriangle) Then                   '###################STD RIGHT TRIANGLE


                ' Only Down and Up produce an outline. With any other facing nothing is added, and
                ' Successful remains True.
                Select Case Me.Facing
                    Case FacingTypes.Down
                        ' Facing Down puts the sloped head from the bottom-left corner up to the
                        ' top-right corner, so the full-height side is on the right. With Width 40
                        ' and Height 20, the head rises 20 over 40.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case FacingTypes.Up
                        ' Facing Up mirrors this: the full-height side is on the left, and the
                        ' head slopes down from the top-left corner to the bottom-right corner.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.Head))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case Else

                        'Incorrect facing for this shape
                End Select


            ElseIf .Equals(ExtendedShapes.IsoscelesTriangle) Then               '############ STD ISOSCELES TRIANGLE

                ' The apex sits at half the width and the full height. With StartX 0 and Width 40,
                ' the two heads meet at X 20.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX + Me.Width / 2, StartY + Height), ComponentLocations.LeftHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

            ElseIf .Equals(ExtendedShapes.ExtendedRightTriangle) Then           '############ EXT RIGHT TRIANGLE

                ' As with the plain right triangle, facings other than Down and Up add nothing.
                Select Case Me.Facing
                    Case FacingTypes.Down
                        ' Facing Down starts with a left side of height ShortSide. The head then
                        ' climbs to the full Height at the right edge, so ShortSide is expected to
                        ' be below Height.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case FacingTypes.Up
                        ' Facing Up swaps the heights: the left side is the full Height, and the
                        ' head falls to ShortSide at the right edge.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.Head))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case Else

                        'Incorrect facing for this shape
                End Select


            ElseIf .Equals(ExtendedShapes.ExtendedIsoscelesTriangle) Then       '############ EXT ISOSCELES TRIANGLE

                ' Both vertical sides rise to ShortSide, and the two heads meet at the centre apex
                ' at full Height.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.RightHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))


            ElseIf .Equals(ExtendedShapes.ClippedCorner) Then                   '############### STD CLIPPED CORNER

                ' HeadLength is the flat part of the head. The clipped corner takes up the rest of
                ' the width, Width − HeadLength.
                Select Case Me.Facing
                    Case FacingTypes.Down
                        ' Facing Down clips the top-left corner. With Width 50 and HeadLength 30,
                        ' the diagonal runs from (0, ShortSide) to (20, Height), and the flat head
                        ' runs from 20 to 50.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + (Width - HeadLength), StartY + Height), ComponentLocations.LeftHead))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case FacingTypes.Up
                        ' Facing Up clips the top-right corner instead. The flat head runs from
                        ' the left edge for HeadLength, and then drops diagonally to ShortSide at
                        ' the right edge.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + HeadLength, StartY + Height), ComponentLocations.Head))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.RightHead))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))


                    Case Else
                        'Wrong facing for this shape
                End Select


            ElseIf .Equals(ExtendedShapes.DoubleClippedCorner) Then             '################## EXT DOUBLE CLIPPED CORNER

                ' The flat head is centred, and each clip spans (Width − HeadLength) / 2. With
                ' Width 60 and HeadLength 20, each clip is 20 wide, so the head runs from X 20 to
                ' X 40.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + ((Width - HeadLength) / 2), StartY + Height), ComponentLocations.LeftHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width - ((Width - HeadLength) / 2), StartY + Height), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + ShortSide), ComponentLocations.RightHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))


            ElseIf .Equals(ExtendedShapes.Hexagon) Then                         '##################### HEXAGON

                ' The constants are π/3 and π/6 radians (60° and 30°). Of the values set here,
                ' only B1Cos is used by the lines below.
                Ds = StartX / Math.Sin(1.0471975511965976) '60 degrees
                B2 = StartY
                B1 = Me.Height / 2 / Math.Sin(1.0471975511965976)
                ' B1Cos is the horizontal inset of the bottom and top corners: (Height/2)·tan 30°.
                ' This makes every slanted edge 60° from horizontal whatever the Width. With
                ' Height 20 the inset is 10 × 0.57735 ≈ 5.77.
                B1Cos = Me.Height / 2 * Math.Tan(0.5235987755982988)
                Me.oComponents.Add(New LineComponent(New PointD(StartX + B1Cos, StartY), New PointD(StartX, StartY + Height / 2), ComponentLocations.LeftSill))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + B1Cos, StartY + Height), ComponentLocations.LeftHead))
                ' StartX + B1Cos + (Width − 2·B1Cos) is StartX + Width − B1Cos. The head and sill
                ' take whatever width remains after both insets, so Width must be at least
                ' 2·B1Cos.
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + B1Cos + (Me.Width - (2 * B1Cos)), StartY + Height), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2), ComponentLocations.RightHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width - B1Cos, StartY), ComponentLocations.RightSill))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + B1Cos, StartY), ComponentLocations.Sill))


            ElseIf .Equals(ExtendedShapes.Octagon) Then                         '#################### OCTAGON

                ' The constant is π/8 radians (22.5°). The shorter dimension d gets a straight
                ' side of d·tan 22.5°, which is the side of a regular octagon fitted in a d-by-d
                ' square. The longer dimension's straight side is stretched by the difference
                ' between the two dimensions.
                If CDbl(Me.Height) >= CDbl(Me.Width) Then
                    Step2 = (Me.Width * Math.Tan(0.39269908175))                'This is the output of (D)
                    Step1 = Step2 + 0 + CDbl(Me.Height) - CDbl(Me.Width)
                    ' Worked case with Height 30 and Width 20: Step2 = 20 × 0.41421 ≈ 8.28, Step1
                    ' = 8.28 + 10 = 18.28, and C = (20 − 8.28)/2 ≈ 5.86. Vertically, 5.86 + 18.28
                    ' + 5.86 = 30.
                    C = (Me.Width - Step2) / 2
                Else
                    ' When Width is greater, the roles swap: the vertical straight side is the
                    ' short one, and C is derived from Height.
                    Step1 = (Me.Height * Math.Tan(0.39269908175))               'This is the output of (D)
                    Step2 = Step1 + 0 + CDbl(Me.Width) - CDbl(Me.Height)
                    C = (Me.Height - Step1) / 2
                End If

                ' The outline starts on the sill at the bottom-left inset and runs clockwise
                ' through the eight vertices. Horizontal extents use Width − 2·C rather than Step2
                ' directly.
                Me.oComponents.Add(New LineComponent(New PointD(StartX + C, StartY), New PointD(StartX, StartY + C), ComponentLocations.LeftSill))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY + C + Step1), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + C, StartY + Height), ComponentLocations.LeftHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + C + (Me.Width - (2 * C)), StartY + Height), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + C + Step1), ComponentLocations.RightHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + C), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + C + (Me.Width - (2 * C)), StartY), ComponentLocations.RightSill))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + C, StartY), ComponentLocations.Sill))


            ElseIf .Equals(ExtendedShapes.Diamond) Then                         '#################### DIAMOND

                ' The four vertices are the midpoints of the bounding box edges. The outline
                ' starts and ends at the left midpoint, and there is no plain Sill or Head
                ' component.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY + (Height / 2)), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + (Height / 2)), ComponentLocations.RightHead))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + (Width / 2), StartY), ComponentLocations.RightSill))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY + (Height / 2)), ComponentLocations.LeftSill))


            ElseIf .Equals(ExtendedShapes.HalfRound) OrElse _
                   .Equals(ExtendedShapes.Eyebrow) Then                         '############# HALF ROUND / STD EYEBROWS

                ' The arc's chord is the full bottom width, and its curvature comes from Radius
                ' alone. Height is not used in this branch.
                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                ' The arc is calculated with the bottom-right corner first. What gets stored is
                ' the component returned by GenerateReverseLine, and the sill is chained from that
                ' stored component back to the start point.
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), Radius)

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))
            ElseIf .Equals(ExtendedShapes.ExtendedHalfRound) OrElse _
                   .Equals(ExtendedShapes.ExtendedEyebrow) Then                 '################ EXTENDED HALF ROUND / EXT EYEBROW

                ' This is the half round lifted onto two vertical sides of height ShortSide, with
                ' the arc spanning between their tops.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))

                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX, StartY + ShortSide), Radius)

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))


            ElseIf .Equals(ExtendedShapes.QuarterRound) OrElse _
                   .Equals(ExtendedShapes.QuarterEyebrow) Then                  '########## QUARTER ROUND / STD QUARTER EYEBROW

                ' Facings other than Down and Up leave the collection empty, and Successful
                ' remains True.
                Select Case Me.Facing

                    Case FacingTypes.Down

                        NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                        ' Facing Down has no left side: the arc runs from the top-right corner
                        ' straight down to the start point, where it meets the sill.
                        NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + Height), New PointD(StartX, StartY), Radius)

                        NewRadiusLine = NewRadiusLine.GenerateReverseLine
                        oComponents.Add(NewRadiusLine)

                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case FacingTypes.Up

                        ' Facing Up has no right side: a full-height left side rises, and the arc
                        ' runs from its top down to the bottom-right corner.
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))

                        NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                        NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY), New PointD(StartX, StartY + Height), Radius)
                        NewRadiusLine = NewRadiusLine.GenerateReverseLine
                        oComponents.Add(NewRadiusLine)
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case Else
                        'Incorrect facing for this shape
                End Select

            ElseIf .Equals(ExtendedShapes.ExtendedQuarterRound) OrElse _
                   .Equals(ExtendedShapes.ExtendedQuarterEyebrow) Then          '######## EXTENDED QUARTER ROUND / EXT QTR EYEBROW

                ' This branch also builds nothing for facings other than Down and Up.
                Select Case Me.Facing

                    Case FacingTypes.Down
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
                        NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                        ' Facing Down: the left side is ShortSide tall, and the arc climbs from
                        ' its top to the top-right corner at full Height. A full-height right side
                        ' follows.
                        NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + Height), New PointD(StartX, StartY + ShortSide), Radius)

                        NewRadiusLine = NewRadiusLine.GenerateReverseLine
                        oComponents.Add(NewRadiusLine)

                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))


                    Case FacingTypes.Up
                        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                        NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                        ' Facing Up reverses the heights: the arc drops from the top of the
                        ' full-height left side to ShortSide at the right edge.
                        NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX, StartY + Height), Radius)
                        NewRadiusLine = NewRadiusLine.GenerateReverseLine
                        oComponents.Add(NewRadiusLine)
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                        Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

                    Case Else
                        'Incorrect facing for this shape
                End Select

            ElseIf .Equals(ExtendedShapes.GothicEyebrow) Then                   '################ GOTIC EYEBROW

                ' Two arcs of the same Radius meet at the peak, at half the width and full height.
                ' Each arc is calculated and then replaced by its GenerateReverseLine result
                ' before being added, left arc first.
                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + (Width / 2), StartY + Height), New PointD(StartX, StartY), Radius)

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)

                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY), New PointD(StartX + (Width / 2), StartY + Height), Radius)

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)
                ' The sill is the only straight component of this shape, and it is chained from
                ' the second arc.
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

            ElseIf .Equals(ExtendedShapes.ExtendedGothicEyebrow) Then           '################ EXT GOTIC EYEBROW

                ' This is the gothic eyebrow raised onto vertical sides of height ShortSide. Both
                ' arcs start and end at ShortSide, not at StartY.
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))

                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + (Width / 2), StartY + Height), New PointD(StartX, StartY + ShortSide), Radius)

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)

                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX + (Width / 2), StartY + Height), Radius)

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))

            ElseIf .Equals(ExtendedShapes.FullCircle) Then                      '################ FULL CIRCLE

                ' The centre is offset by Radius on both axes, so StartX and StartY are the
                ' lower-left corner of the circle's bounding square. Width and Height play no
                ' part.
                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                NewRadiusLine.CenterPoint = New PointD(StartX + Radius, StartY + Radius)
                NewRadiusLine.Radius = Radius
                NewRadiusLine.StartAngle = 0
                ' The sweep from 0 to 2π gives one closed component, so no sill line is added.
                NewRadiusLine.EndAngle = 2 * Math.PI

                NewRadiusLine = NewRadiusLine.GenerateReverseLine
                oComponents.Add(NewRadiusLine)

            ElseIf .Equals(ExtendedShapes.ExtendedInverseEyebrow) Then          '################# EXT INVERSE EYEBROW

                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                NewRadiusLine = New RadiusComponent(ComponentLocations.Head)
                ' Unlike the other arc branches, this arc is stored exactly as calculated, without
                ' a GenerateReverseLine call. It runs from the top-left corner to the top-right
                ' corner at full Height.
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX, StartY + Height), New PointD(StartX + Width, StartY + Height), Radius)
                oComponents.Add(NewRadiusLine)
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill))


            ElseIf .Equals(ExtendedShapes.ExtendedOgeeEyebrow) Then             '################## EXT OGEE EYEBROW

                ' B2 = cos(asin((W/2)/(2R)))·2R = √((2R)² − (W/2)²). This places the middle centre
                ' exactly 2R from each side centre, so arcs of radius R meet there. With R 10 and
                ' W 20: asin 0.5 = 30°, and B2 = 0.866 × 20 ≈ 17.32. Width must not exceed
                ' 4·Radius, or Math.Asin returns NaN.
                B2 = Math.Cos(Math.Asin((Me.Width / 2) / (Radius + Radius))) * (Radius + Radius)
                B1 = Math.Cos(Math.Asin((Me.Width / 2) / (Radius + Radius))) * (Radius + Radius)
                ' The side centres sit Radius above the tops of the vertical sides, on the left
                ' and right edges. The middle centre is at mid-width, B2 below them. In the
                ' example above it is about 7.32 below ShortSide.
                M_PointHelper = New PointD(StartX, StartY + ShortSide + Radius)
                M_PointHelper2 = New PointD(StartX + (Width / 2), M_PointHelper.Y - B2)
                C_PointHelper = New PointD(StartX + Width, StartY + ShortSide + Radius)
                M_VectorComponent = New VectorComponent
                M_VectorComponent.GenerateFromStartPointEndPoint(M_PointHelper, M_PointHelper2)
                ' SD is the direction from the left centre toward the middle centre. Adding π to
                ' Direction turns the vector around, so SelKey is the direction back toward the
                ' left centre. A and ED are found the same way from the right centre.
                SD = M_VectorComponent.AbsoluteDirection
                M_VectorComponent.Direction = M_VectorComponent.Direction + Math.PI
                SelKey = M_VectorComponent.AbsoluteDirection
                M_VectorComponent = New VectorComponent
                M_VectorComponent.GenerateFromStartPointEndPoint(C_PointHelper, M_PointHelper2)
                A = M_VectorComponent.AbsoluteDirection
                M_VectorComponent.Direction = M_VectorComponent.Direction + Math.PI
                ED = M_VectorComponent.AbsoluteDirection

                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide))
                ' 4.71238898038469 is 3π/2 radians. Because each side centre is exactly Radius
                ' above the top of its side line, that angle marks where the outer arcs meet the
                ' sides, provided angles are measured from the positive X axis.
                Me.oComponents.Add(New RadiusComponent(Me.Radius, M_PointHelper, 4.71238898038469, SD, ComponentLocations.Head))
                Me.oComponents.Add(New RadiusComponent(Me.Radius, M_PointHelper2, SelKey, ED, ComponentLocations.Head))
                Me.oComponents.Add(New RadiusComponent(Me.Radius, C_PointHelper, A, 4.71238898038469, ComponentLocations.Head))
                ' These last two sides are built from explicit points rather than chained from the
                ' previous component, so they still close the outline whatever end point the right
                ' arc reports.
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill))


                '               METHODS FOR CENTERED SHAPES           '
                '######################################################
            ElseIf .Equals(ExtendedShapes.StandardVerticalRect) Then        '############ STANDARD VERTICAL RECT

                ' From here on each shape is built by a dedicated GC_ member, and its Boolean
                ' result becomes this method's result. RecalcuatePropertiesFromComponents still
                ' runs afterwards, even when that member returns False.
                Successful = Me.GC_StandardVerticalRect

            ElseIf .Equals(ExtendedShapes.StandardHorizontalRect) Then      '############ STANDARD HORIZONTAL RECT

                Successful = Me.GC_StandardHorizontalRect

            ElseIf .Equals(ExtendedShapes.ArchOutArchIn) Then               '############ ARCH OUT ARCH IN

                Successful = Me.GC_ArchOutArchIn

            ElseIf .Equals(ExtendedShapes.ArchOutRectIn) Then               '############## ARCH OUT RECT IN

                Successful = Me.GC_ArchOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutArchIn) Then               '############# RECT OUT ARCH IN

                Successful = Me.GC_RectOutArchIn

            ElseIf .Equals(ExtendedShapes.InvArchOutInvArchIn) Then         '############# INVERSE ARCH OUT INVERSE ARCH IN

                Successful = Me.GC_InvArchOutInvArchIn

            ElseIf .Equals(ExtendedShapes.InvArchOutRectIn) Then            '############# INVERSE ARCH OUT RECT IN

                Successful = Me.GC_InvArchOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutInvArchIn) Then            '############## RECT OUT INVERSE ARCH IN

                Successful = Me.GC_RectOutInvArchIn

            ElseIf .Equals(ExtendedShapes.ArchOutInvArchIn) Then            '############### ARCH OUT INVERSE ARCH IN

                Successful = Me.GC_ArchOutInvArchIn

            ElseIf .Equals(ExtendedShapes.QuarterArchOutQuarterArchIn) Then '#################### QUARTER ARCH OUT QUARTER ARCH IN


                ' The quarter-arch, ogee, rail, peaked and scallop variants below follow the same
                ' rule: the GC_ member fills oComponents itself and reports its own success.
                Successful = Me.GC_QtrArchOutQtrArchIn

            ElseIf .Equals(ExtendedShapes.QuarterArchOutRectIn) Then        '#################### QUARTER ARCH OUT RECT IN

                Successful = Me.GC_QtrArchOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutQuarterArchIn) Then        '#################### RECT OUT QUARTER ARCH IN
                Successful = Me.GC_RectOutQtrArchIn

            ElseIf .Equals(ExtendedShapes.InvQuarterArchOutInvQuarterArchIn) Then '############ INV QUARTER ARCH OUT INV QUARTER ARCH IN

                Successful = Me.GC_InvQtrArchOutInvQtrArchIn

            ElseIf .Equals(ExtendedShapes.InvQuarterArchOutRectIn) Then     '############ INV QUARTER ARCH OUT RECT IN

                Successful = Me.GC_InvQtrArchOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutInvQuarterArchIn) Then     '############ RECT OUT INV QUARTER ARCH IN

                Successful = Me.GC_RectOutInvQtrArchIn

            ElseIf .Equals(ExtendedShapes.OgeeOutOgeeIn) Then               '############ OGEE OUT OGEE IN

                Successful = Me.GC_OgeeOutOgeeIn

            ElseIf .Equals(ExtendedShapes.OgeeOutRectIn) Then               '############ OGEE OUT RECT IN

                Successful = Me.GC_OgeeOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutOgeeIn) Then               '########### RECT OUT OGEE IN

                Successful = Me.GC_RectOutOgeeIn

            ElseIf .Equals(ExtendedShapes.InvOgeeOutInvOgeeIn) Then         '########### INV OGEE OUT INV OGEE IN

                Successful = Me.GC_InvOgeeOutInvOgeeIn

            ElseIf .Equals(ExtendedShapes.InvOgeeOutRectIn) Then            '########### INV OGEE OUT RECT IN

                Successful = Me.GC_InvOgeeOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutInvOgeeIn) Then            '############# RECT OUT INV OGEE IN

                Successful = Me.GC_RectOutInvOgeeIn

            ElseIf .Equals(ExtendedShapes.OgeeOutInvOgeeIn) Then            '############ OGEE OUT INV OGEE IN

                Successful = Me.GC_OgeeOutInvOgeeIn

            ElseIf .Equals(ExtendedShapes.InvOgeeOutOgeeIn) Then            '############ INV OGEE OUT OGEE IN

                Successful = Me.GC_InvOgeeOutOgeeIn

            ElseIf .Equals(ExtendedShapes.HalfOgeeOutHalfOgeeIn) Then       '############# HALF OGEE OUT HALF OGEE IN

                Successful = Me.GC_HalfOgeeOutHalfOgeeIn

            ElseIf .Equals(ExtendedShapes.FrenchOgeeOutFrenchOgeeIn) Then   '################## FRENCH OGEE OUT FRENCH OGEE IN

                Successful = Me.GC_FrenchOgeeOutFrenchOgeeIn

            ElseIf .Equals(ExtendedShapes.FrenchOgeeOutRectIn) Then         '############ FRENCH OGEE OUT RECT IN

                Successful = Me.GC_FrenchOgeeOutRectIn

            ElseIf .Equals(ExtendedShapes.RectOutFrenchOgeeIn) Then         '########### RECT OUT FRENCH OGEE IN

                Successful = Me.GC_RectOutFrenchOgeeIn
            ElseIf .Equals(ExtendedShapes.BulletRail) Then                  '############# BULLET RAIL

                Successful = Me.GC_BulletRail


            ' The rail variants are dispatched like the others; only their GC_ member determines
            ' what components are added.
            ElseIf .Equals(ExtendedShapes.ArchDefRectOutArchDefRectIn) Then '############### ARCH BOTTOM RAIL
                Successful = Me.GC_ArchDefRectOutArchDefRectIn

            ElseIf .Equals(ExtendedShapes.TrueCircleRail) Then              '############ Circle BOTTOM RAIL
                Successful = Me.GC_TrueCircleRail

            ElseIf .Equals(ExtendedShapes.PeakedOutInvPeakedIn) Then        '############# PEAKED OUT INV PEAKED IN
                Successful = Me.GC_PeakedOutInvPeakedIn

            ElseIf .Equals(ExtendedShapes.ScallopOutInvScallopIn) Then      '############# SCALLOP OUT INV SCALLOP IN
                Successful = Me.GC_ScallopOutInvScallopIn

            ElseIf .Equals(ExtendedShapes.RectOutDoubleArchIn) Then         '############ RECT OUT DOUBLE ARCH IN

                Successful = Me.GC_RectOutDoubleArchIn

            ElseIf .Equals(ExtendedShapes.RectOutInvArchIn) Then            '################ THRESHOLD

                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide))
                NewRadiusLine = New RadiusComponent(ComponentLocations.Sill)
                NewRadiusLine.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), Radius)
                oComponents.Add(NewRadiusLine)

            Else
                '#####################
                'UNDEFINED SHAPE CODE
                '#####################
                Return False

            End If


        End With


        '***********************************************************
        '***********************************************************
        'HEIGHT OF ALL OBJECTS THAT
        'ARE CONSTRUCTED HERE ARE ASSUMED TO BE POSITIVE VALUES
        'WIDTH OF ALL OBJECTS ARE ASSUMED TO BE POSITIVE VALUES.

        'UPDATE OVERALL HEIGHT AND WIDTH VALUES OF THIS SHAPE.
        'This will update to a default 2D bounding box 

        Me.RecalcuatePropertiesFromComponents()

        ' This is False only when a GC_ member returned False; every inline branch leaves it True,
        ' even if its facing produced no components. An unmatched shape returns False earlier,
        ' before any recalculation.
        Return Successful
    End Function

#End Region
    
End Class
