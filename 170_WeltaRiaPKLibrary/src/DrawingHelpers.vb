' Builds chains of circular arcs that weave back and forth across a reference line, measures how
' far a point lies along an arc, writes PointD values to text and reads them back, and reworks
' render layers. GenerateUniformTraversingCurveList places equally spaced centers above and below
' a horizontal copy of the line and derives the end angles. It then hands those centers to
' GenerateTraversingCurveList, which sizes each radius so that neighbouring arcs meet, and finally
' rotates the arcs onto the line's direction. GenerateUniformOffsettedLayer first calls
' GenerateSimplifiedPrimesLayer to break regions into loose lines and arcs, then sorts and offsets
' them through SGFunctions and packs the result into one region. ParsePointD reads the text format
' that PointDToString writes.
Imports System.Math
Imports DorroTo.RenderControl.PrimesFuncs
Imports ZALDETIA.Interface.ParadigmPlus
Imports WeltaRia

Partial Public Class SharedLibrary
  Inherits VSAPKLibrary

  Partial Public Class DrawingHelpers
    Inherits VSACommon

    ''' <summary>
    ''' Selects how the one-off correction in GenerateUniformTraversingCurveList treats RadiiOffset.
    ''' NotSpecified leaves it as given. AlphaRadius lowers it and BetaRadius raises it, in both
    ''' cases by the gap between RadiusSpecification and the first center's distance plus offset.
    ''' </summary>
    Public Enum TraversingRadiusSpecificationTypes
      NotSpecified = 0
      AlphaRadius = 1
      BetaRadius = 2
    End Enum

    ''' <summary>
    ''' Generates a List of Radius Components traversing the Line Components specified. 
    ''' </summary>
    ''' <param name="InvertCurves">Whether the Radiuses will be traversing the subsequent or the preceeding side of the Source Line.</param>
    ''' <param name="RadiiOffset">The difference between the Source Line and the first Connecting Radius.
    ''' [positive values go below or to the left]</param>
    Public Overloads Shared Function GenerateTraversingCurveList(ByVal SourceCenterPoints() As PointD, _
                                                                       ByVal InvertCurves As Boolean, _
                                                                       ByVal StartAngle As Double, _
                                                                       ByVal EndAngle As Double, _
                                                                       ByVal RadiiOffset As Double) As RadiusComponent()
      Dim oResult As New List(Of RadiusComponent)

      Dim curLineIsOffset As Boolean
      ' Carries the radius for the arc at the current index. Each arc takes whatever is left of
      ' the distance to the next center, so consecutive arcs touch on the segment joining their
      ' centers.
      Dim PrevArcRadius As Double

      ' Fewer than two centers give an empty array, because the first radius is derived from the
      ' first pair of centers.
      If SourceCenterPoints.Length >= 2 Then

        Dim oPreviousSourceLine As New VectorComponent
        Dim oSourceLine As VectorComponent
        Dim oOffsetLine As VectorComponent
        Dim oConnectorLine As VectorComponent

        Dim oArc As RadiusComponent

        For i As Integer = 0 To SourceCenterPoints.GetUpperBound(0)
          curLineIsOffset = True

          ' An index is skipped when the previous segment is shorter than the radius it must
          ' carry. A skipped index changes no state, so every later index fails the same test and
          ' the chain ends there.
          If i > 0 Then
            If oPreviousSourceLine.Magnitude < PrevArcRadius Then
              curLineIsOffset = False
            End If
          End If

          If curLineIsOffset = True Then
            oArc = New RadiusComponent

            oSourceLine = New VectorComponent
            oOffsetLine = New VectorComponent
            oConnectorLine = New VectorComponent

            Select Case i
              ' For the first center the radius is half the first segment plus RadiiOffset. For
              ' example, centers (0,0),(10,0),(20,0) with an offset of 1 give radius 6, which
              ' leaves 10-6=4 for the second arc and 10-4=6 for the third.
              Case 0
                oSourceLine.GenerateFromStartPointEndPoint(SourceCenterPoints(i), SourceCenterPoints(i + 1))
                oOffsetLine.GenerateFromMagnitudeAndDirection(oSourceLine.Magnitude / 2, oSourceLine.Direction + PI)
                oConnectorLine.GenerateFromMagnitudeAndDirection(oSourceLine.Magnitude / 2, oSourceLine.Direction)
                PrevArcRadius = oSourceLine.Magnitude / 2 + RadiiOffset
              ' The last center has no following point, so oSourceLine stays a fresh vector and
              ' both reference directions come from the previous segment.
              Case SourceCenterPoints.GetUpperBound(0)
                oOffsetLine.GenerateFromMagnitudeAndDirection(PrevArcRadius, oPreviousSourceLine.Direction + PI)
                oConnectorLine.GenerateFromMagnitudeAndDirection(PrevArcRadius, oPreviousSourceLine.Direction)
              ' Middle centers start in the direction pointing back along the previous segment and
              ' end along the next segment.
              Case Else
                oSourceLine.GenerateFromStartPointEndPoint(SourceCenterPoints(i), SourceCenterPoints(i + 1))
                oOffsetLine.GenerateFromMagnitudeAndDirection(PrevArcRadius, oPreviousSourceLine.Direction + PI)
                oConnectorLine.GenerateFromMagnitudeAndDirection(PrevArcRadius, oSourceLine.Direction)
            End Select

            ' A non-positive radius, such as one produced by a negative RadiiOffset larger than
            ' half the first segment, adds no arc. The full segment length then becomes the next
            ' radius, and oPreviousSourceLine is not advanced.
            If PrevArcRadius > 0 Then
              oArc.CenterPoint = SourceCenterPoints(i)
              oArc.Radius = PrevArcRadius
              ' Each arc runs from the offset direction to the connector direction. The comparison
              ' that decides whether the end is pushed a full turn (2π) past the connector
              ' direction is reversed between odd and even indices. InvertCurves swaps which
              ' parity uses which test, so successive arcs bulge to opposite sides.
              If InvertCurves Then
                If i Mod 2 <> 0 Then

                  If oConnectorLine.AbsoluteDirection < oOffsetLine.AbsoluteDirection Then
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = PI * 2 + oConnectorLine.AbsoluteDirection
                  Else
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = oConnectorLine.AbsoluteDirection
                  End If
                Else

                  If oConnectorLine.AbsoluteDirection > oOffsetLine.AbsoluteDirection Then
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = PI * 2 + oConnectorLine.AbsoluteDirection
                  Else
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = oConnectorLine.AbsoluteDirection
                  End If
                End If
              Else
                If i Mod 2 = 0 Then
                  If oConnectorLine.AbsoluteDirection < oOffsetLine.AbsoluteDirection Then
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = PI * 2 + oConnectorLine.AbsoluteDirection
                  Else
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = oConnectorLine.AbsoluteDirection
                  End If
                Else
                  If oConnectorLine.AbsoluteDirection > oOffsetLine.AbsoluteDirection Then
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = PI * 2 + oConnectorLine.AbsoluteDirection
                  Else
                    oArc.StartAngle = oOffsetLine.AbsoluteDirection
                    oArc.EndAngle = oConnectorLine.AbsoluteDirection
                  End If
                End If
              End If

              ' The caller's angles replace the computed start of the first arc and the computed
              ' end of the last arc, so the chain ends are set by the caller.
              If i = 0 Then 'First Curve
                'Use first angle in list 
                oArc.StartAngle = StartAngle
              ElseIf i = SourceCenterPoints.GetUpperBound(0) Then ' Last Curve
                'Use last angle in list
                oArc.EndAngle = EndAngle
              End If


              ' Whatever the current radius leaves of the distance to the next center becomes the
              ' next radius. Because r1 + r2 then equals that distance, the two circles touch.
              PrevArcRadius = oSourceLine.Magnitude - oArc.Radius
              oResult.Add(oArc)

              oPreviousSourceLine = oSourceLine
            Else
              PrevArcRadius = oSourceLine.Magnitude
            End If
          End If
        Next
      End If
      Return oResult.ToArray
    End Function

    Public Overloads Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer) As RadiusComponent()
      ' Shorthand for no offset, no radius specification and non-inverted curves.
      Return GenerateUniformTraversingCurveList(ReferenceLine, Frequency, 0, 0, TraversingRadiusSpecificationTypes.NotSpecified, False)
    End Function

    Public Overloads Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer, ByVal InvertCurve As Boolean) As RadiusComponent()
      ' Same defaults as the two-argument form, except that the curve side is chosen by
      ' InvertCurve.
      Return GenerateUniformTraversingCurveList(ReferenceLine, Frequency, 0, 0, TraversingRadiusSpecificationTypes.NotSpecified, InvertCurve)
    End Function
    Public Overloads Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer, ByVal RadiiOffset As Double, ByVal InvertCurve As Boolean) As RadiusComponent()
      ' Applies RadiiOffset without any radius specification correction.
      Return GenerateUniformTraversingCurveList(ReferenceLine, Frequency, RadiiOffset, 0, TraversingRadiusSpecificationTypes.NotSpecified, InvertCurve)
    End Function

    ''' <summary>
    ''' A Frequency below 1 makes CenterPoints(0) throw. A Frequency of 1 yields an empty array,
    ''' because GenerateTraversingCurveList needs two centers.
    ''' </summary>
    Public Overloads Shared Function GenerateUniformTraversingCurveList(ReferenceLine As LineComponent, Frequency As Integer, RadiiOffset As Double, RadiusSpecification As Double, RadiusSpecificationType As TraversingRadiusSpecificationTypes, InvertCurve As Boolean) As RadiusComponent()
      'Params:
      '  ReferenceLine       Line to which the Uniform Traversing Curve List will be aligned to.
      '  Frequency           The number of arcs that will be generated.
      '
      '  RadiiOffset         The difference between the Source Line and the first Connecting Radius.
      '                        [positive values go below or to the left]
      '  RadiusSpecification The desired value for the Specifiaction type. If not available, then RadiiOffset will be assumed.
      '  RadiusSpecificationType  
      '                      NotSpecified: RadiiOffset will be used for all radii when modifying offset.
      '                      AlphaRadius: RadiiOffset will be used as Alpha when modifying offset.
      '                      BetaRadius: RadiiOffset will be used as Beta when modifying offset.

      'Create CenterPoints
      Dim CenterPoints As New List(Of PointD)
      Dim oTempArr() As RadiusComponent
      Dim ReferenceDirection As VectorComponent


      Dim StartAngle As Double = PI
      Dim EndAngle As Double = PI * 2
      ' Centers are laid out along +X from the line start and are only rotated onto this direction
      ' at the end, so until then the reference line is treated as horizontal.
      ReferenceDirection = ReferenceLine.GetVector

      Dim tX, tY As Double
      Dim tModOffset, tHypotenuse As Double

      For i As Integer = 0 To Frequency - 1
        ' Each X is the midpoint of one of Frequency equal slices: StartX + L/F*(i+0.5). With L=40
        ' and F=4, the centers sit at X offsets 5, 15, 25 and 35, each one slice length (10) above
        ' or below the start.
        tX = ReferenceLine.StartX + (ReferenceLine.Length / Frequency * (i + 1)) - (ReferenceLine.Length / Frequency / 2)

        ' Non-inverted curves put even-indexed centers one slice above and odd-indexed centers one
        ' slice below; InvertCurve swaps the signs.
        If InvertCurve = True Then
          If i Mod 2 = 0 Then
            tY = ReferenceLine.StartY - (ReferenceLine.Length / Frequency)
          Else
            tY = ReferenceLine.StartY + (ReferenceLine.Length / Frequency)
          End If
        Else
          If i Mod 2 = 0 Then
            tY = ReferenceLine.StartY + (ReferenceLine.Length / Frequency)
          Else
            tY = ReferenceLine.StartY - (ReferenceLine.Length / Frequency)
          End If
        End If

        ' Only the first center adjusts RadiiOffset. Because of Abs, the direction of the change
        ' depends only on the type. With L=40, F=4 and offset 0 the hypotenuse is √125 ≈ 11.18, so
        ' a specification of 8 gives a change of 3.18: Alpha sets the offset to -3.18 and Beta to
        ' +3.18.
        Select Case RadiusSpecificationType
          Case TraversingRadiusSpecificationTypes.AlphaRadius
            If i = 0 Then
              tHypotenuse = (Sqrt((tX - ReferenceLine.StartX) ^ 2 + (tY - ReferenceLine.StartY) ^ 2)) + RadiiOffset
              tModOffset = Abs(RadiusSpecification - tHypotenuse)
              RadiiOffset = RadiiOffset - tModOffset
            End If
          Case TraversingRadiusSpecificationTypes.BetaRadius
            If i = 0 Then
              tHypotenuse = (Sqrt((tX - ReferenceLine.StartX) ^ 2 + (tY - ReferenceLine.StartY) ^ 2)) + RadiiOffset
              tModOffset = Abs(RadiusSpecification - tHypotenuse)
              RadiiOffset = RadiiOffset + tModOffset
            End If
        End Select

        CenterPoints.Add(New PointD(tX, tY))
      Next

      'Calculate Start and End Angle
      Dim tOrthoStartX As Double = (CenterPoints(0).X - ReferenceLine.StartX)
      Dim tOrthoStartPow As Double = (CenterPoints(0).X - ReferenceLine.StartX) ^ 2

      Dim tOrthoEndX As Double = (ReferenceLine.StartX + ReferenceLine.Length - CenterPoints(CenterPoints.Count - 1).X)
      Dim tOrthoEndPow As Double = (ReferenceLine.StartX + ReferenceLine.Length - CenterPoints(CenterPoints.Count - 1).X) ^ 2

      ' Acos of the horizontal gap over the offset radius gives where the first circle reaches the
      ' line start. With L=40, F=4 and offset 0 this is Acos(5/11.18) ≈ 1.107. The first radius
      ' later computed is half of the 22.36 distance between the first two centers, also 11.18. A
      ' ratio beyond ±1 makes Acos return NaN.
      StartAngle = Acos(tOrthoStartX / (Sqrt((tOrthoStartPow) + (CenterPoints(0).Y - ReferenceLine.StartY) ^ 2) + RadiiOffset))
      ' Radii alternate between half-distance plus and minus the offset. The last center therefore
      ' carries -RadiiOffset when Frequency is even and +RadiiOffset when it is odd.
      EndAngle = Acos(tOrthoEndX / (Sqrt((tOrthoEndPow + (CenterPoints(CenterPoints.Count - 1).Y - ReferenceLine.StartY) ^ 2)) + If(Frequency Mod 2 = 0, -RadiiOffset, RadiiOffset)))

      ' Folds each Acos result into the quadrant where the line end lies as seen from its center.
      ' Non-inverted, the first center at (5,10) from the start sees the start along (-5,-10),
      ' whose angle is π + 1.107 ≈ 4.249.
      If InvertCurve = True Then
        StartAngle = PI - StartAngle

        ' The last center's side depends on the parity of Frequency, so the end angle is either
        ' mirrored to 2π minus the angle or kept as is.
        If Frequency Mod 2 = 0 Then
          EndAngle = (PI * 2) - EndAngle
        Else
          EndAngle = (0) + EndAngle
        End If
      Else
        StartAngle = PI + StartAngle
        If Frequency Mod 2 = 0 Then
          EndAngle = (0) + EndAngle 'For Even, counter offset is necessary.
        Else
          EndAngle = (PI * 2) - EndAngle ' For Odd, Ending needs to be arranged to create circle.
        End If
      End If

      '  Finalize Generation.
      oTempArr = GenerateTraversingCurveList(CenterPoints.ToArray, InvertCurve, StartAngle, EndAngle, RadiiOffset)

      ' Rotates each arc about the line start by the line's direction, carrying the horizontal
      ' layout onto the actual line.
      For Each tItem In oTempArr
        tItem.Rotate(New PointD(ReferenceLine.StartX, ReferenceLine.StartY), ReferenceDirection.Direction)
      Next

      Return oTempArr

    End Function

    ''' <summary>
    ''' Experimental. Determine which is the user's intent? Additive / Assign / Average / NotSupported.       
    ''' </summary>
    Public Overloads Shared Function ModifyTraversingCurveListRadii(ByVal SourceRadiusComponents() As RadiusComponent, ByVal RadiusOffsetAmount As Double) As RadiusComponent()
      ' Returns Nothing rather than an empty array whenever the result list is empty, so callers
      ' must test for Nothing.
      Dim oResult As New List(Of RadiusComponent)
      Dim oArc As RadiusComponent

      For j As Integer = 0 To UBound(SourceRadiusComponents)
        oArc = SourceRadiusComponents(j)
      Next j

      If oResult.Count > 0 Then
        Return oResult.ToArray
      Else
        Return Nothing
      End If

    End Function

    Public Overloads Shared Function GetSweepDistanceFromStart(ByVal SourceRadius As RadiusComponent, _
                                                                     ByVal SourcePoint As PointD) As Double
      Dim oVec As New VectorComponent

      ' The point counts as lying on the circle only when its distance from the center is within
      ' 0.001 of the radius; otherwise the result is -1.
      oVec.GenerateFromStartPointEndPoint(SourceRadius.CenterPoint, SourcePoint)

      If System.Math.Abs(oVec.Magnitude - SourceRadius.Radius) < 0.001 Then

        ' Hyper-extended arcs compare the point's direction with the AbsoluteDirection of vectors
        ' built from the start and end angles. With a positive sweep, a point below both has
        ' wrapped past 2π, so 2π is added before measuring from the start. A negative sweep
        ' mirrors this, and a point that matches neither branch falls through to -1.
        If SourceRadius.IsHyperExtended Then
          Dim oStartVec As New VectorComponent
          Dim oEndVec As New VectorComponent

          oStartVec.GenerateFromMagnitudeAndDirection(SourceRadius.Radius, SourceRadius.StartAngle)
          oEndVec.GenerateFromMagnitudeAndDirection(SourceRadius.Radius, SourceRadius.EndAngle)

          If SourceRadius.SweepAngle > 0 Then
            If oVec.Direction < (oStartVec.AbsoluteDirection - 0.0001) And oVec.Direction < (oEndVec.AbsoluteDirection + 0.0001) Then
              Return Math.Abs((oVec.Direction + System.Math.PI * 2) - oStartVec.AbsoluteDirection)
            ElseIf oVec.Direction > oStartVec.AbsoluteDirection - 0.0001 Then
              Return System.Math.Abs(oVec.Direction - oStartVec.AbsoluteDirection)
            End If
          Else
            If oVec.Direction > (oStartVec.AbsoluteDirection + 0.0001) And oVec.Direction > (oEndVec.AbsoluteDirection - 0.0001) Then
              Return Math.Abs((oVec.Direction - System.Math.PI * 2) - oStartVec.AbsoluteDirection)
            ElseIf oVec.Direction < oStartVec.AbsoluteDirection + 0.0001 Then
              Return System.Math.Abs(oVec.Direction - oStartVec.AbsoluteDirection)
            End If
          End If
        Else
          ' A point at direction 0 is read as 2π when the arc starts or ends at 2π, and vice
          ' versa, so a point on the seam is measured from the same side as the arc.
          If (System.Math.Abs(oVec.Direction) < 0.0001) And _
             ((Math.Abs(SourceRadius.StartAngle - System.Math.PI * 2) < 0.0001) Or (Math.Abs(SourceRadius.EndAngle - System.Math.PI * 2) < 0.0001)) Then
            oVec.Direction = System.Math.PI * 2
          ElseIf (System.Math.Abs(oVec.Direction - System.Math.PI * 2) < 0.0001) And _
                 ((Math.Abs(SourceRadius.StartAngle) < 0.0001) Or (Math.Abs(SourceRadius.EndAngle) < 0.0001)) Then
            oVec.Direction = 0
          End If

          Dim tAngle1, tAngle2 As Double
          tAngle1 = -1
          tAngle2 = -1

          Dim tLocalAngle As Double = -1

          If SourceRadius.IsPointOnLine(SourcePoint) Then
            ' When the arc's start lies outside 0..2π, the point's direction is shifted a full
            ' turn onto the same side. For example, a start of -1.571 with a positive sweep and a
            ' point direction of 6.0 exceeds ≈4.712, so the local angle becomes 6.0-2π ≈ -0.283
            ' and the distance is about 1.288.
            If SourceRadius.SweepAngle > 0 And SourceRadius.StartAngle < 0 And oVec.Direction > SourceRadius.StartAngle + System.Math.PI * 2 - 0.0001 Then
              'Point is toward 0 from start.
              tLocalAngle = oVec.Direction - System.Math.PI * 2
            ElseIf SourceRadius.SweepAngle > 0 And SourceRadius.StartAngle > System.Math.PI * 2 And oVec.Direction > SourceRadius.StartAngle - System.Math.PI * 2 - 0.0001 Then
              'Point is toward 0 from start.
              tLocalAngle = oVec.Direction + System.Math.PI * 2
            ElseIf SourceRadius.SweepAngle < 0 And SourceRadius.StartAngle > System.Math.PI * 2 And oVec.Direction < SourceRadius.StartAngle - System.Math.PI * 2 + 0.0001 Then
              'Point is toward PI*2 from start.
              tLocalAngle = oVec.Direction + System.Math.PI * 2
            ElseIf SourceRadius.SweepAngle < 0 And SourceRadius.StartAngle < 0 And oVec.Direction < SourceRadius.StartAngle + System.Math.PI * 2 + 0.0001 Then
              'Point is toward 0 from start.
              tLocalAngle = oVec.Direction - System.Math.PI * 2
            Else
              tLocalAngle = oVec.Direction
            End If

            tAngle1 = System.Math.Abs(SourceRadius.StartAngle - tLocalAngle)
          End If

          If SourceRadius.SweepAngle > 0 Then
            If oVec.Direction > SourceRadius.StartAngle - 0.0001 And oVec.Direction < SourceRadius.EndAngle + 0.0001 Then
              tAngle2 = System.Math.Abs(oVec.Direction - SourceRadius.StartAngle)
            End If
          Else
            If oVec.Direction < SourceRadius.StartAngle + 0.0001 And oVec.Direction > SourceRadius.EndAngle - 0.0001 Then
              tAngle2 = System.Math.Abs(oVec.Direction - SourceRadius.StartAngle)
            End If
          End If

          ' Stays -1 when IsPointOnLine rejects the point.
          Return tAngle1

        End If
      End If
      Return -1
    End Function


    ''' <summary>
    ''' Exceptions are not handled and will be thrown. 
    ''' </summary>
    Public Overloads Shared Function ParsePointD(ByVal SourceString As String, ByVal Provider As System.IFormatProvider) As PointD
      Dim oPoint As PointD = PointD.Empty

      ' Expects text such as {X=1.5|Y=-2}: X is read between "X=" and "|", and Y between "Y=" and
      ' "}". The first occurrence of each marker is used. The Provider should match the one given
      ' to PointDToString.
      oPoint = New PointD(Double.Parse(SourceString.Substring(SourceString.IndexOf("X=") + 2, SourceString.IndexOf("|") - (SourceString.IndexOf("X=") + 2)), Provider), _
                          Double.Parse(SourceString.Substring(SourceString.IndexOf("Y=") + 2, SourceString.IndexOf("}") - (SourceString.IndexOf("Y=") + 2)), Provider))

      Return oPoint

    End Function
    Public Overloads Shared Function PointDToString(ByVal SourcePoint As PointD, Provider As System.IFormatProvider) As String

      ' The "|" separator lets a provider whose decimal separator is a comma still produce text
      ' that ParsePointD can split.
      Return "{X=" + SourcePoint.X.ToString(Provider) + "|Y=" + SourcePoint.Y.ToString(Provider) + "}"

    End Function

    Public Function GenerateSimplifiedPrimesLayer(SourceLayer As Controls.RenderControl.Primes.LayerContainer) As Controls.RenderControl.Primes.LayerContainer
      ' Only DrawLine, DrawArc and DrawRegion primes are carried over, matched by simple type
      ' name. Lines and arcs are passed to AddPrime as the same objects.
      Dim oResult As New Controls.RenderControl.Primes.LayerContainer(SourceLayer.sLayerName)

      For Each oDrawItem As Controls.RenderControl.Primes.ADrawItems In SourceLayer.oPrimes
        Dim oLocalDrawItems As New List(Of Controls.RenderControl.Primes.ADrawItems)

        Select Case oDrawItem.GetType.Name
          Case GetType(Controls.RenderControl.Primes.DrawLine).Name
            oLocalDrawItems.Add(oDrawItem)
          Case GetType(Controls.RenderControl.Primes.DrawArc).Name
            oLocalDrawItems.Add(oDrawItem)
          ' Breaks regions into free-standing lines and arcs that take the layer's color and the
          ' region's line style.
          Case GetType(Controls.RenderControl.Primes.DrawRegion).Name
            Dim oDrawRegion As Controls.RenderControl.Primes.DrawRegion = DirectCast(oDrawItem, Controls.RenderControl.Primes.DrawRegion)
            For Each oDrawRegionItem As Controls.RenderControl.Primes.DrawRegion.RegionItem In oDrawRegion.RegionItems
              Select Case oDrawRegionItem.Type
                Case Controls.RenderControl.Primes.DrawRegion.RegionType.RegionLine
                  Dim oLine As Controls.RenderControl.Primes.DrawRegion.RegionLine = CType(oDrawRegionItem.Item, Controls.RenderControl.Primes.DrawRegion.RegionLine)
                  oLocalDrawItems.Add(New Controls.RenderControl.Primes.DrawLine(oLine.X1, oLine.Y1, oLine.X2, oLine.Y2, 0, SourceLayer.color, oDrawRegion.LineStyle))
                Case Controls.RenderControl.Primes.DrawRegion.RegionType.RegionArc
                  Dim oArc As Controls.RenderControl.Primes.DrawRegion.RegionArc = CType(oDrawRegionItem.Item, Controls.RenderControl.Primes.DrawRegion.RegionArc)
                  ' Mirrors region arc angles against 360. For example, a StartAngle of 30 and an
                  ' EndAngle of 60 become 330 and 270, with EndAngle taken as an extent from the
                  ' start.
                  oLocalDrawItems.Add(Controls.RenderControl.Primes.DrawArc.GenerateFromAbsoluteStartEndAngles(oArc.CenterX, _
                                                                                oArc.CenterY, _
                                                                                oArc.Radius, _
                                                                                360 - oArc.StartAngle, _
                                                                                360 - oArc.StartAngle - oArc.EndAngle, _
                                                                                False, 0, SourceLayer.color, oDrawRegion.LineStyle))
              End Select
            Next
        End Select

        For Each sItem In oLocalDrawItems
          oResult.AddPrime(sItem)
        Next
      Next

      Return oResult
    End Function

    Public Function GenerateUniformOffsettedLayer(ByVal SourceLayer As Controls.RenderControl.Primes.LayerContainer, OffsetAmount As Double, OffsettedLayerName As String) As Controls.RenderControl.Primes.LayerContainer
      ' Uses a line tolerance of 0.01 and an angle tolerance of 0.00001.
      Return GenerateUniformOffsettedLayer(SourceLayer, OffsetAmount, OffsettedLayerName, 0.01, 0.00001)
    End Function
    Public Function GenerateUniformOffsettedLayer(ByVal SourceLayer As Controls.RenderControl.Primes.LayerContainer, _
                                                        OffsetAmount As Double, _
                                                        OffsettedLayerName As String, _
                                                        LineTolerance As Double, _
                                                        AngleTolerance As Double) As Controls.RenderControl.Primes.LayerContainer

      ' The result carries OffsettedLayerName and ends up holding a single DrawRegion built from
      ' the offset primes.
      Dim oResult As New Controls.RenderControl.Primes.LayerContainer(OffsettedLayerName)

      'Purge any region items / simplify entity
      Dim oLayer As Controls.RenderControl.Primes.LayerContainer = GenerateSimplifiedPrimesLayer(SourceLayer)
      ' Regions are flattened first, so SGFunctions receives only lines and arcs to sort and
      ' offset.
      Dim aDrawItems() As Controls.RenderControl.Primes.ADrawItems = SGFunctions.GetPrimes(oLayer)

      'Sort Primes into traversing order.
      aDrawItems = SGFunctions.GetSortedPrimes(aDrawItems, LineTolerance, AngleTolerance, Nothing, Nothing)

      'Offset Primes
      aDrawItems = SGFunctions.GetOffsettedPrimes(aDrawItems, OffsetAmount, LineTolerance, AngleTolerance, Nothing, Nothing)

      'Point is where the match occture between segments that can be used in rotate to match fucntions. This case, null is passed.
      Dim oRegion As New Controls.RenderControl.Primes.DrawRegion
      ' The offset primes become region items in sorted order; any type other than DrawLine and
      ' DrawArc is left out.
      For Each sItem In aDrawItems
        Select Case sItem.GetType.Name
          Case GetType(Controls.RenderControl.Primes.DrawLine).Name
            Dim oLine As Controls.RenderControl.Primes.DrawLine = DirectCast(sItem, Controls.RenderControl.Primes.DrawLine)
            oRegion.AddLine(oLine.X1, oLine.Y1, oLine.X2, oLine.Y2)
          Case GetType(Controls.RenderControl.Primes.DrawArc).Name
            Dim oArc As Controls.RenderControl.Primes.DrawArc = DirectCast(sItem, Controls.RenderControl.Primes.DrawArc)
            ' Raw angles are converted from degrees to radians and narrowed to Single. The region
            ' arc gets EndAngleRaw as its start and StartAngleRaw - EndAngleRaw as its extent, so
            ' 90 and 0 give 0 and about 1.5708.
            oRegion.AddArc(oArc.CenterX, oArc.CenterY, oArc.Radius, CSng(oArc.EndAngleRaw * (PI / 180)), CSng((oArc.StartAngleRaw - oArc.EndAngleRaw) * (PI / 180)))
        End Select
      Next

      oResult.oPrimes.Add(oRegion)
      Return oResult
    End Function

  End Class

End Class
