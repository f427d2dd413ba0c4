' Provides planar geometry helpers for PointD values: a side-of-line test, point-in-polygon counts
' by crossing number and by winding number, distances, a full-turn vector angle, an angular sort
' about a centre and a polygon centroid. The winding count relies on the side test, so a change to
' that test's tolerance changes which boundary points count. The crossing and winding counts read
' only consecutive vertex pairs, so callers must repeat the first vertex at the end to close the
' polygon. The centroid routine closes its own copy instead. Text helpers join label/value pairs
' or plain strings into newline-separated blocks, and StatusLogging keeps shared log paths and
' formats nested exception chains.
Imports System.IO
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.GeneralMath

''' <summary>
''' Provides General Utility Functions Shared Across Multiple Systems
''' </summary>

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary


#Region "PK Internal Classes"

    ''' <summary>
    ''' Provides Helper Functions Pertinent to Certain Mathematical Operations and Conversions
    ''' Commonly Used by Paradigm Plus But Not Covered by the CommonLibrary
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class MathHelpers

        ''' <summary>
        ''' Result of the side test; NotSpecified covers points on or very near the line and input
        ''' that cannot be classified.
        ''' </summary>
        Public Enum LeftOrRight
            NotSpecified
            Left
            Right
        End Enum

        Public Enum NegativeNumberRoundingOptions
            UpToZero
            UpFromZero
        End Enum
        ''' <summary>
        ''' Takes the 2D cross product of (End - Start) and (Test - Start), which is positive when
        ''' the test point lies counter-clockwise of the directed line, left in a Y-up frame.
        ''' Example: Start (0,0), End (1,0), Test (0,1) gives 1*1 - 0*0 = 1, so the result is Left.
        ''' </summary>
        Public Shared Function IsPointLeftOrRightOfLine(ByVal LineStartPoint As PointD, _
        ByVal LineEndPoint As PointD, _
        ByVal TestPoint As PointD) As LeftOrRight

            Dim CrossProductEval As Double
            CrossProductEval = (LineEndPoint.X - LineStartPoint.X) * (TestPoint.Y - LineStartPoint.Y) - (TestPoint.X - LineStartPoint.X) * (LineEndPoint.Y - LineStartPoint.Y)
            ' The 0.001 tolerance applies to the raw cross product, which grows with line length,
            ' not to the perpendicular distance. A long line therefore treats a slightly off-line
            ' point as further from collinear than a short line does.
            If Math.Abs(CrossProductEval) < 0.001 Then
                Return LeftOrRight.NotSpecified
            End If
            If CrossProductEval > 0.0 Then
                Return LeftOrRight.Left
            End If
            If CrossProductEval < 0.0 Then
                Return LeftOrRight.Right
            End If
            ' Reached only when CrossProductEval is NaN, because NaN fails all three comparisons
            ' above.
            Return LeftOrRight.NotSpecified
        End Function
        ''' <summary>
        ''' Folds the absolute angle down by whole turns only when MatchOnTwoPi is True, so 2*PI
        ''' counts as zero only in that mode. Example: -2*PI + 0.00005 has an absolute value above
        ''' 2*PI - 0.0001, so one subtraction leaves 0.00005, which is under 0.0001 and returns
        ''' True.
        ''' </summary>
        Public Shared Function AngleIsZero(ByVal Radians As Double, ByVal MatchOnTwoPi As Boolean) As Boolean
            Dim SourceAngle As Double = Math.Abs(Radians)
            If MatchOnTwoPi = True Then
                ' Math.Abs inside the loop keeps the value non-negative, so an angle just under a
                ' full turn folds to a small positive residue rather than a negative one. The loop
                ' stops once the value is below 2*PI - 0.0001.
                While SourceAngle > (2 * Math.PI) - 0.0001
                    SourceAngle = Math.Abs(SourceAngle - (2 * Math.PI))
                End While
            End If
            If SourceAngle < 0.0001 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Compares each axis separately with an exclusive 0.001 limit, so the match region is a
        ''' square, not a circle. Points 0.0009 apart on both X and Y are equal even though their
        ''' straight-line gap is about 0.00127.
        ''' </summary>
        Public Shared Function PointsAreEqual(ByVal Point1 As PointD, _
                                              ByVal Point2 As PointD) As Boolean

            If Math.Abs(Point1.X - Point2.X) < 0.001 AndAlso _
                Math.Abs(Point1.Y - Point2.Y) < 0.001 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns the Crossing Number (A Sum Of the Number of Times the Vertical
        ''' Line Intercepts Each Line Which Makes Up the Closed Polygon Defined 
        ''' by OuterPoints)
        ''' </summary>
        ''' <param name="SourcePoint"></param>
        ''' <param name="OuterPoints"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCrossingNumber(ByVal SourcePoint As PointD, _
                                                 ByVal OuterPoints() As PointD) As Integer
            ' Counts how many polygon edges a ray from the test point toward +X crosses. An odd
            ' total means inside under the even-odd rule.
            Dim SumOfCrossings As Integer = 0
            ' The test point and every vertex pass through MathHelpers.Round with 0.001 and
            ' Nearest before comparison. Coordinates that differ only in noise below that step
            ' then compare as equal in the Y tests below.
            Dim TestPoint As PointD = _
                New PointD(MathHelpers.Round(SourcePoint.X, 0.001, GeneralMath.RoundDirection.Nearest), _
                           MathHelpers.Round(SourcePoint.Y, 0.001, GeneralMath.RoundDirection.Nearest))
            Dim RoundedOuterPoints As New List(Of PointD)
            For Each SourceOuterPoint As PointD In OuterPoints
                RoundedOuterPoints.Add(New PointD(MathHelpers.Round(SourceOuterPoint.X, 0.001, GeneralMath.RoundDirection.Nearest), _
                         MathHelpers.Round(SourceOuterPoint.Y, 0.001, GeneralMath.RoundDirection.Nearest)))
            Next

            ' Only consecutive pairs are read. Without a repeated first vertex at the end, the
            ' closing edge is never tested.
            For LineCounter As Integer = 0 To RoundedOuterPoints.Count - 2
                ' Each edge counts only when one end is at or below the test Y and the other is
                ' strictly above. A vertex lying exactly on the ray's height is then counted once
                ' for the two edges that share it. Horizontal edges never qualify.
                If ((RoundedOuterPoints(LineCounter).Y <= TestPoint.Y And RoundedOuterPoints(LineCounter + 1).Y > TestPoint.Y) _
                 Or ((RoundedOuterPoints(LineCounter).Y > TestPoint.Y) And (RoundedOuterPoints(LineCounter + 1).Y <= TestPoint.Y))) Then
                    ' The condition above guarantees the two Y values differ, so this divisor is
                    ' never zero. The result is the fraction along the edge at which it reaches
                    ' the test Y.
                    Dim VtCrossingIntercept As Double = (TestPoint.Y - RoundedOuterPoints(LineCounter).Y) / _
                                                        (RoundedOuterPoints(LineCounter + 1).Y - RoundedOuterPoints(LineCounter).Y)
                    ' Counts the crossing only when the edge's X at the test height lies strictly
                    ' right of the point. Example: square (0,0),(2,0),(2,2),(0,2),(0,0) and point
                    ' (1,1). Edge (2,0)-(2,2) gives fraction 0.5 and X 2, so it counts. Edge
                    ' (0,2)-(0,0) gives X 0, so it does not. The total is 1, which is odd, meaning
                    ' inside.
                    If TestPoint.X < RoundedOuterPoints(LineCounter).X + VtCrossingIntercept * (RoundedOuterPoints(LineCounter + 1).X - RoundedOuterPoints(LineCounter).X) Then
                        SumOfCrossings += 1
                    End If
                End If
            Next
            Return SumOfCrossings
        End Function
        ''' <summary>
        ''' Returns a Winding Number Description Of the Position of the Source
        ''' Point Relative To the the Points Comprising a Closed Polygon (Each 
        ''' of the Source Points Is Expected to Be Vertices Of That Polygon)
        ''' </summary>
        ''' <param name="SourcePoint"></param>
        ''' <param name="OuterPoints"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetWindingNumber(ByVal SourcePoint As PointD, _
                                                ByVal OuterPoints() As PointD) As Integer
            ' Adds 1 for each upward edge that has the point on its left and subtracts 1 for each
            ' downward edge that has the point on its right. A nonzero total means the polygon
            ' winds around the point. Unlike the crossing number, no rounding is applied here.
            Dim WindingNumber As Integer = 0
            ' As with the crossing number, the vertex list must end with its first vertex for the
            ' closing edge to count.
            For VtCounter As Integer = 0 To OuterPoints.Length - 2
                If OuterPoints(VtCounter).Y <= SourcePoint.Y Then
                    If OuterPoints(VtCounter + 1).Y > SourcePoint.Y Then
                        ' An upward edge starts at or below the point's Y and ends strictly above
                        ' it. Points the side test returns as NotSpecified, within its 0.001
                        ' cross-product band, add nothing.
                        If MathHelpers.IsPointLeftOrRightOfLine(OuterPoints(VtCounter), _
                                                                OuterPoints(VtCounter + 1), _
                                                                SourcePoint) = LeftOrRight.Left Then
                            WindingNumber += 1
                        End If
                    End If
                Else
                    If OuterPoints(VtCounter + 1).Y <= SourcePoint.Y Then
                        ' A downward edge starts above the point's Y and ends at or below it. The
                        ' same half-open rule as the upward case keeps a shared vertex from being
                        ' counted twice.
                        If MathHelpers.IsPointLeftOrRightOfLine(OuterPoints(VtCounter), _
                                                                OuterPoints(VtCounter + 1), _
                                                                SourcePoint) = LeftOrRight.Right Then
                            WindingNumber -= 1
                        End If
                    End If
                End If
            Next
            Return WindingNumber
        End Function
        ''' <summary>
        ''' Rounds a Value to the Nearest Multiple of Tolerance and Trims the Result
        ''' to the Number of Decimal Places Used by Tolerance
        ''' </summary>
        ''' <param name="Value"></param>
        ''' <param name="Tolerance"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function RoundToFraction(ByVal Value As Single, _
                                               ByVal Tolerance As Single) As Single
            ' GeneralMath.Round snaps the value to a multiple of Tolerance. Single arithmetic can
            ' leave trailing binary noise, which the decimal-place trim below removes.
            Dim RoundedFracValue As Single = GeneralMath.Round(Value, Tolerance, GeneralMath.RoundDirection.Nearest)
            Dim StrTol As String = Tolerance.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim TolDecimalPos As Integer = StrTol.IndexOf(".")
            Dim NumPlaceAfterDecimal As Integer = 0
            If TolDecimalPos >= 0 Then
                ' The place count is the number of characters after the point in the
                ' invariant-culture text of Tolerance. Example: 0.25 formats as "0.25", the point
                ' sits at index 1, and 4 - 1 - 1 gives 2 places. A whole tolerance such as 1 has
                ' no point and gives 0 places.
                NumPlaceAfterDecimal = StrTol.Length - TolDecimalPos - 1
            End If
            ' Math.Round takes a Double here, so the Single is widened, rounded with the default
            ' to-even midpoint rule, and narrowed back.
            RoundedFracValue = CType(Math.Round(RoundedFracValue, NumPlaceAfterDecimal), Single)
            Return RoundedFracValue
        End Function
        ''' <summary>
        ''' Returns the Pythagoran Magnitude of a 2D Vector Defined By Two Points
        ''' </summary>
        ''' <param name="PointOne">This Value Represents the Tail of the Vector</param>
        ''' <param name="PointTwo">This Value Represents the Head of the Vector</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Calculate2DMagnitude(ByVal PointOne As PointD, _
                                            ByVal PointTwo As PointD) As Double
            ' Takes the Euclidean length of PointTwo - PointOne. Example: (0,0) to (3,4) gives
            ' Sqrt(9 + 16) = 5, the same result GetDistanceBetweenPoints returns.
            Dim Vector As PointD
            Vector.X = PointTwo.X - PointOne.X
            Vector.Y = PointTwo.Y - PointOne.Y
            Return Math.Sqrt((Vector.X * Vector.X) + (Vector.Y * Vector.Y))
        End Function

        Public Shared Function CalculatePointToLineDistance(ByVal SourcePoint As PointD, _
                                                            ByVal SourceLineStartPoint As PointD, _
                                                            ByVal SourceLineEndPoint As PointD) As Double
            Dim ResultDistance As Double = 0.0

            ' With these coefficients, A*x + B*y + C equals the cross product used by
            ' IsPointLeftOrRightOfLine, and dividing by the line length turns it into a
            ' perpendicular distance. A positive result therefore means the Left side. Example:
            ' line (0,0)-(1,0) gives A = 0, B = 1, C = 0, and point (0,1) gives 1.
            Dim ALineCoefficient As Double = SourceLineStartPoint.Y - SourceLineEndPoint.Y
            Dim BLineCoefficient As Double = SourceLineEndPoint.X - SourceLineStartPoint.X
            Dim AddLineCoefficient As Double = SourceLineStartPoint.X * SourceLineEndPoint.Y - SourceLineEndPoint.X * SourceLineStartPoint.Y

            'Ax+By+C verson of linear equation
            ResultDistance = (ALineCoefficient * SourcePoint.X + _
                              BLineCoefficient * SourcePoint.Y + _
                              AddLineCoefficient) / Math.Sqrt(Math.Pow(Math.Abs(ALineCoefficient), 2) + Math.Pow(BLineCoefficient, 2))
            ' The value is signed by the side of the line. When both line points coincide, A and B
            ' are zero and the divisor is zero.
            Return ResultDistance
        End Function

        ''' <summary>
        ''' Returns the Direct Distance Between Two Points
        ''' </summary>
        ''' <param name="PointOne">Source Point One</param>
        ''' <param name="PointTwo">Source Point Two</param>
        ''' <returns>Direct Distance as Double</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDistanceBetweenPoints(ByVal PointOne As PointD, _
                                                        ByVal PointTwo As PointD) As Double
            Return Math.Sqrt(Math.Pow(PointTwo.X - PointOne.X, 2) + Math.Pow(PointTwo.Y - PointOne.Y, 2))
        End Function

        ''' <summary>
        ''' Returns the Angle Between the Positive X-Axis and the Ray Defined By the Vector's Line
        ''' </summary>
        ''' <param name="SourceVector"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetVectorArcTan(ByVal SourceVector As PointD) As Double

            ' Shifts Math.Atan, whose range is only -PI/2 to PI/2, into the range 0 to 2*PI
            ' according to the quadrant. Example: (-1,1) gives -PI/4 + PI = 3*PI/4, and (1,-1)
            ' gives -PI/4 + 2*PI = 7*PI/4.
            If SourceVector.X < 0 AndAlso SourceVector.Y >= 0 Then
                Return Math.Atan(SourceVector.Y / SourceVector.X) + Math.PI

            ElseIf SourceVector.X < 0 AndAlso SourceVector.Y < 0 Then
                Return Math.Atan(SourceVector.Y / SourceVector.X) + Math.PI

            ElseIf SourceVector.X >= 0 AndAlso SourceVector.Y < 0 Then
                ' When X is 0 and Y is negative, Y/X is negative infinity and Atan gives -PI/2, so
                ' this branch returns 3*PI/2.
                Return Math.Atan(SourceVector.Y / SourceVector.X) + (2 * Math.PI)
            Else
                ' When X is 0 and Y is positive, the division gives positive infinity and Atan
                ' gives PI/2. When both are 0, 0/0 is NaN and NaN is returned.
                Return Math.Atan(SourceVector.Y / SourceVector.X)
            End If

        End Function
        ''' <summary>
        ''' Returns the Source Points Sorted by Direction About and Relative to the CenterPoint
        ''' </summary>
        ''' <param name="CenterPoint"></param>
        ''' <param name="SourcePoints"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSortedPointsClockwise(ByVal CenterPoint As PointD, _
                                                        ByVal SourcePoints() As PointD) As PointD()
            ' Orders the points by the ascending Direction of the vector from CenterPoint to each
            ' point, so the order follows whatever angle convention VectorComponent.Direction
            ' uses. An empty input array gives UBound -1, zero-length work arrays and an empty
            ' result.
            Dim SortedPolygon As List(Of PointD) = New List(Of PointD)
            Dim VectorDirections(UBound(SourcePoints)) As Double
            Dim SortedDirections As List(Of Double) = New List(Of Double)
            For CompCounter As Integer = 0 To UBound(SourcePoints)
                Dim VectorComp As VectorComponent = New VectorComponent
                ' Directions are stored at the same index as their source point, so a matching
                ' direction value can be mapped back to its point.
                VectorComp.GenerateFromStartPointEndPoint(CenterPoint, SourcePoints(CompCounter))
                VectorDirections(CompCounter) = VectorComp.Direction
            Next
            SortedDirections = New List(Of Double)(VectorDirections)
            ' The sorted list is a permutation of VectorDirections. Every sorted value therefore
            ' has at least one matching index not yet used, which keeps the search loop below from
            ' running past the array.
            SortedDirections.Sort()
            Dim UsedIndexes(UBound(SourcePoints)) As Boolean
            For Each SortedDirection As Double In SortedDirections
                ' Array.IndexOf returns the first exact match not yet used, so points that share
                ' a direction value each appear once.
                Dim PointIndex As Integer = Array.IndexOf(VectorDirections, SortedDirection)
                ' Steps forward to the next exact match while the found index has already been
                ' taken. The whole sort costs O(n^2) in the worst case.
                While UsedIndexes(PointIndex)
                    PointIndex = Array.IndexOf(VectorDirections, SortedDirection, PointIndex + 1)
                End While
                UsedIndexes(PointIndex) = True
                SortedPolygon.Add(SourcePoints(PointIndex))
            Next
            Return SortedPolygon.ToArray()
        End Function
        ''' <summary>
        ''' Computes the polygon centroid with the shoelace formula. Example: square
        ''' (0,0),(2,0),(2,2),(0,2) gives A = 4 and X and Y sums of 24 each, so the centroid is
        ''' 24/(6*4) = (1,1). The vertex order may be either direction, because A and both sums flip
        ''' sign together.
        ''' </summary>
        Public Shared Function CalculateCenterOfMass(ByVal SourceVerticies As PointD()) As PointD
            Dim TmpPt As PointD = PointD.Empty
            Dim A As Double
            ' ReDim Preserve allocates a new, longer array and rebinds only the ByVal parameter,
            ' so the caller's array keeps its length. The last slot repeats the first vertex to
            ' close the polygon. If the caller already repeated it, the extra edge has zero length
            ' and adds nothing.
            ReDim Preserve SourceVerticies(SourceVerticies.Length)
            SourceVerticies(SourceVerticies.Length - 1) = SourceVerticies(0)
            A = 0
            ' A is the signed area times two before the halving below.
            For VtCounter As Integer = 0 To SourceVerticies.Length - 2
                A = A + (SourceVerticies(VtCounter).X * SourceVerticies(VtCounter + 1).Y) - _
                        (SourceVerticies(VtCounter + 1).X * SourceVerticies(VtCounter).Y)
            Next
            ' Zero area, such as collinear or coincident vertices, makes the 1/(6*A) factors
            ' divide by zero and yields infinite or NaN coordinates.
            A = 0.5 * A
            For VtCounter As Integer = 0 To SourceVerticies.Length - 2
                TmpPt.X = TmpPt.X + ((SourceVerticies(VtCounter).X + SourceVerticies(VtCounter + 1).X) * _
                          ((SourceVerticies(VtCounter).X * SourceVerticies(VtCounter + 1).Y) - _
                          (SourceVerticies(VtCounter + 1).X * SourceVerticies(VtCounter).Y)))
            Next
            ' Each X term is (x_i + x_i+1) multiplied by the same cross term used for the area, so
            ' the X and Y loops must walk the same edge order as the area loop.
            TmpPt.X = TmpPt.X * (1 / (6 * A))
            For VtCounter As Integer = 0 To SourceVerticies.Length - 2
                TmpPt.Y = TmpPt.Y + ((SourceVerticies(VtCounter).Y + SourceVerticies(VtCounter + 1).Y) * _
                      ((SourceVerticies(VtCounter).X * SourceVerticies(VtCounter + 1).Y) - _
                      (SourceVerticies(VtCounter + 1).X * SourceVerticies(VtCounter).Y)))
            Next
            TmpPt.Y = TmpPt.Y * (1 / (6 * A))
            Return TmpPt
        End Function
    End Class

    Public Class StatusReportingHelpers

        ''' <summary>
        ''' A label and value pair that GenerateTextBlockFromStandardAttributes renders as one
        ''' "Label:  Value" line.
        ''' </summary>
        Public Structure StandardTextAttribute
            Public Label As String
            Public Value As String
            Public Sub New(ByVal NewLabel As String, _
                           ByVal NewValue As String)
                Label = NewLabel
                Value = NewValue
            End Sub
        End Structure
        Public Shared Function GenerateAttributeLookupReport(ByVal SourceGroupID As Integer, _
                                                             ByVal AttributeOne As String, _
                                                             ByVal AttributeTwo As String, _
                                                             ByVal AttributeThree As String) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedWindowsetTemplateInformation(ByVal SourceWindowset As AWindowset) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedWindowTemplateInformation(ByVal SourceWindow As AWindow) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedAnswerReport(ByVal SourceAnswer As Answer) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedQuestionReport(ByVal SourceQuestion As Question) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedDimensionReport(ByVal SourceDimension As Dimension) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedMullReport(ByVal SourceMull As Mull) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedTemplateReport(ByVal Templates As WindowTemplateCombo) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedBayPropertiesReport(ByVal SourceBayProperties As VSAPKLibrary.BayCalculationProperties) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedBowPropertiesReport(ByVal SourceBowProperties As VSAPKLibrary.BowCalculationProperties) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateSimpleWindowTypeReport(ByVal SourceWindow As AWindow) As String
            Dim ReportLines As String = ""


            Return ReportLines
        End Function
        Public Shared Function GenerateQuestionChangeReport(ByVal NewQuestion As Question, _
                                                            ByVal OldQuestion As Question) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDimensionChangeReport(ByVal NewDimension As Dimension, _
                                                             ByVal OldDimension As Dimension) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateMullTypeChangeReport(ByVal OldMull As Mull, _
                                                            ByVal NewMull As Mull, _
                                                            ByVal SourceWindowset As AWindowset) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateMullOptionChangeReport(ByVal OldMull As Mull, _
                                                              ByVal NewMull As Mull, _
                                                              ByVal SourceWindowset As AWindowset) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateWindowTransformReport(ByVal window As WeltaRia.AWindow, _
                                                             ByVal NewTemplates As WindowTemplateCombo, _
                                                             ByVal OldTemplates As WindowTemplateCombo) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedDrawingInfoReport(ByVal SourceDrawingInformation As DrawingInformation) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        Public Shared Function GenerateDetailedDrawingParametricParametersReport(ByVal SourceParametricParameters As ParametricParameterList) As String
            Dim ReportLines As String = ""

            Return ReportLines
        End Function
        ''' <summary>
        ''' Renders each pair as the label, a colon, two spaces and the value. Pairs are separated
        ''' by vbNewLine with no trailing newline. Example: ("Width","36") and ("Height","48") give
        ''' "Width:  36", a newline, then "Height:  48". No arguments give an empty string.
        ''' </summary>
        Public Shared Function GenerateTextBlockFromStandardAttributes(ByVal ParamArray SourceAttributes() As StandardTextAttribute) As String
            Dim ReportLines As String = ""

            For SodCounter As Integer = 0 To UBound(SourceAttributes)
                ReportLines &= SourceAttributes(SodCounter).Label & ":  " & SourceAttributes(SodCounter).Value
                ' The last entry gets no newline, so blocks can be concatenated or indented
                ' without a dangling blank line.
                If SodCounter < UBound(SourceAttributes) Then
                    ReportLines &= vbNewLine
                End If
            Next

            Return ReportLines
        End Function
        ''' <summary>
        ''' Joins the list entries in order with vbNewLine between them and none after the last, the
        ''' same layout as the attribute block.
        ''' </summary>
        Public Shared Function GenerateFromGeneralStringList(ByVal SourceList As List(Of String))
            Dim ReportLines As String = ""
            For LineCounter As Integer = 0 To SourceList.Count - 1
                ReportLines &= SourceList(LineCounter)
                If LineCounter < SourceList.Count - 1 Then
                    ReportLines &= vbNewLine
                End If
            Next
            Return ReportLines
        End Function
    End Class

    Public Structure AdvPerformanceCounter
        Public PerfMon As CommonLibrary.ParadigmPerformance
        Public Running As Boolean
    End Structure
    ''' <summary>
    ''' Reports the Location of a Unit Glass Group Relative to Other Terminal Glass Groups In the Assembly
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum GlassLocations
        NotSpecified = 0
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
        Center = 5
        LeftCenter = 6
        RightCenter = 7
        TopCenter = 8
        BottomCenter = 9
        Unknown = 10
    End Enum

    Public Enum NameTypes
        DisplayName = 0
        BackendName = 1
    End Enum

#End Region

End Class

#Region "StatusLogging class"

Public Class StatusLogging
    ''' <summary>
    ''' Stores the Path to the File Used to Store the Messages
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared FilePath As String = ""
    ''' <summary>
    ''' Stores the Path to the File Used to Store Old Message
    ''' Information
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared BackupFilePath As String = ""
    Public Shared RestartLogging As Boolean = False
    ''' <summary>
    ''' Puts both log files in the current user's Documents folder. Until this runs, FilePath and
    ''' BackupFilePath hold their initial empty strings.
    ''' </summary>
    Public Shared Sub SetDefaultFilePaths()
        Dim FolderPath As String = ""
        FolderPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        FilePath = FolderPath & "\PPLog.log"
        BackupFilePath = FolderPath & "\OldPPLog.bak"
    End Sub
    ''' <summary>
    ''' Writes a Log Message With Default Parameters for Additional Info and
    ''' Error Level
    ''' </summary>
    ''' <param name="SourceMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WriteSimpleLogMessage(ByVal SourceMessage As String) As Boolean
        ' Defaults the additional info to an empty string and the level to OK, then delegates to
        ' the three-argument overload.
        Return WriteSimpleLogMessage(SourceMessage, "", StatusErrorLevels.OK)
    End Function

    ''' <summary>
    ''' Writes a Log Message With Default Parameters for 
    ''' Error Level
    ''' </summary>
    ''' <param name="SourceMessage"></param>
    ''' <param name="AdditionalInfoMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WriteSimpleLogMessage(ByVal SourceMessage As String, _
                    ByVal AdditionalInfoMessage As String) As Boolean
        ' Keeps the caller's additional info and defaults only the level to OK.
        Return WriteSimpleLogMessage(SourceMessage, AdditionalInfoMessage, StatusErrorLevels.OK)
    End Function

    Public Shared Function WriteSimpleLogMessage(ByVal SourceMessage As String, _
            ByVal AdditionalInfoMessage As String, _
            ByVal ErrorMessageLevel As StatusErrorLevels) As Boolean
        Dim FileCreationNeeded As Boolean = False

        Return FileCreationNeeded
    End Function

    ''' <summary>
    ''' Writes a Standard Error Message Generated in Response to an Exception
    ''' to the Status Logger
    ''' </summary>
    ''' <param name="SourceException"></param>
    ''' <remarks></remarks>
    Public Shared Function WriteSimpleErrorLogMessage(ByVal SourceException As Exception) As Boolean
        ' Supplies a fixed headline and passes the exception to the two-argument overload.
        Return WriteSimpleErrorLogMessage("Error encountered in PK", SourceException)
    End Function

    ''' <summary>
    ''' Writes a Standard Error Message Generated in Response to an Exception
    ''' to the Status Logger
    ''' </summary>
    ''' <param name="SourceException"></param>
    ''' <remarks></remarks>
    Public Shared Function WriteSimpleErrorLogMessage(ByVal SourceMessage As String, ByVal SourceException As Exception) As Boolean
        ' The full exception text, including inner exceptions, is indented one level under the
        ' headline and logged at HardError level.
        Return WriteSimpleLogMessage(SourceMessage, SharedLibrary.IndentTextBlock(GenerateFullExceptionMessage(SourceException, False), 1), StatusErrorLevels.HardError)
    End Function

    ''' <summary>
    ''' Formats an Exception Message Including Its Stack Trace and Inner Exceptions
    ''' </summary>
    ''' <param name="SourceException"></param>
    ''' <param name="IsInnerException"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GenerateFullExceptionMessage(ByVal SourceException As Exception, ByVal IsInnerException As Boolean) As String
        ' Builds the message and stack trace of one exception and then recurses into its
        ' InnerException. Each level's text is indented once more than its parent's, so depth in
        ' the chain shows as indentation. The recursion ends at the first exception with no inner
        ' exception.
        Dim MessageReport As String = ""
        If IsInnerException = True Then
            MessageReport &= "Inner Exception:"
            MessageReport &= System.Environment.NewLine
        End If
        MessageReport &= SourceException.Message & System.Environment.NewLine
        ' An exception that was never thrown has a null StackTrace, and the & operator treats that
        ' as an empty string.
        MessageReport &= SourceException.StackTrace
        If IsNothing(SourceException.InnerException) = False Then
            ' Passing True labels the nested block "Inner Exception:" so it can be told apart from
            ' the outer message.
            MessageReport &= SharedLibrary.IndentTextBlock(GenerateFullExceptionMessage(SourceException.InnerException, True), 1)
        End If
        Return MessageReport
    End Function

    Private Shared Function ConvertToBinary(ByVal SourceString As String) As String
        Dim ConvertedBinary As String = SourceString
        Return ConvertedBinary
    End Function
End Class

''' <summary>
''' An exception type for this library with the three standard System.Exception constructors, each
''' passing its arguments straight to the base class.
''' </summary>
Public Class CustomPKException
    Inherits System.Exception

    ''' <summary>
    ''' Creates a New CustomPKException
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates a New CustomPKException
    ''' </summary>
    ''' <param name="SourceMessage"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal SourceMessage As String)
        MyBase.New(SourceMessage)
    End Sub

    ''' <summary>
    ''' Creates a New CustomPKException
    ''' </summary>
    ''' <param name="SourceMessage"></param>
    ''' <param name="SourceInnerException"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal SourceMessage As String, ByVal SourceInnerException As System.Exception)
        MyBase.New(SourceMessage, SourceInnerException)
    End Sub
End Class



#End Region
