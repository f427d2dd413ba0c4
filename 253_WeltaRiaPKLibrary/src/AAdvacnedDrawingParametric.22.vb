' Builds drawable layers for a parametric shape, checks that its geometry can be drawn, and
' rebuilds its components from an extended shape. Recalculate regenerates Components through
' GeneralShapeParametric when a Shape is set, and otherwise recomputes properties from the
' existing components. ValidForDrawing then checks those components and the shape parameters.
' DrawComponentBreakout combines the DrawMeLayers output with an optional report layer from
' DrawDimensionReports. Adorners and drawing details return their own arrays. Components,
' Adorners, DrawingDetails and oDrawingSettings are the shared state these methods read.
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.SharedLibrary
Imports System.Math

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP
    Implements IAdvancedDrawingParametric, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Copies each component's primes onto oGeneralLayer. A prime is dispatched by its full runtime
    ''' type name, so only these four exact types are added and any other prime, including a
    ''' subclass, is skipped. White acts as a placeholder colour and is swapped for PrimesColor. A
    ''' non-empty overrideColor is applied afterwards, so it wins over both.
    ''' </summary>
    Private Sub DrawRegionOpenShape(ByVal oGeneralLayer As LayerContainer, ByVal overrideColor As Drawing.Color)
        For Each component As IComponent In Me.Components
            For Each Prime As ADrawItems In component.GenerateGeneralPrimeList ' Drawing the perimeter
                Select Case Prime.GetType.ToString
                    Case "DorroTo.RenderControl.Primes.DrawLine"
                        Dim tmpLine As DrawLine = DirectCast(Prime, DrawLine)
                        ' Dashed style is applied only to lines and arcs; regions and text keep
                        ' their own line style.
                        If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
                            tmpLine.LineStyle = Convert.ToInt16(oDrawingSettings.GetLineStyleIndex)
                        End If
                        ' Example: a white line with overrideColor Red ends Red, while the same
                        ' line with an empty overrideColor ends in PrimesColor.
                        If tmpLine.LineColor.Equals(Drawing.Color.White) Then tmpLine.LineColor = oDrawingSettings.PrimesColor
                        If Not overrideColor.IsEmpty Then tmpLine.LineColor = overrideColor
                        oGeneralLayer.AddPrime(tmpLine)

                    Case "DorroTo.RenderControl.Primes.DrawArc"
                        Dim tmpArc As DrawArc = DirectCast(Prime, DrawArc)
                        If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
                            tmpArc.LineStyle = Convert.ToInt16(oDrawingSettings.GetLineStyleIndex)
                        End If
                        If tmpArc.LineColor.Equals(Drawing.Color.White) Then tmpArc.LineColor = oDrawingSettings.PrimesColor
                        If Not overrideColor.IsEmpty Then tmpArc.LineColor = overrideColor
                        oGeneralLayer.AddPrime(tmpArc)

                    Case "DorroTo.RenderControl.Primes.DrawRegion"
                        Dim tmpRegion As DrawRegion = DirectCast(Prime, DrawRegion)
                        ' The override below touches only the outline, so a region's fill stays
                        ' PrimesColor or its own colour even when overrideColor is set.
                        If tmpRegion.Fill.Equals(Drawing.Color.White) Then tmpRegion.Fill = oDrawingSettings.PrimesColor
                        If tmpRegion.LineColor.Equals(Drawing.Color.White) Then tmpRegion.LineColor = oDrawingSettings.PrimesColor
                        If Not overrideColor.IsEmpty Then tmpRegion.LineColor = overrideColor
                        oGeneralLayer.AddPrime(tmpRegion)

                    Case "DorroTo.RenderControl.Primes.DrawText"
                        Dim tmpText As DrawText = DirectCast(Prime, DrawText)
                        ' Text has no line style; only its font colour follows the
                        ' white-placeholder and override rules.
                        If tmpText.FontColor.Equals(Drawing.Color.White) Then tmpText.FontColor = oDrawingSettings.PrimesColor
                        If Not overrideColor.IsEmpty Then tmpText.FontColor = overrideColor
                        oGeneralLayer.AddPrime(tmpText)
                End Select
            Next
        Next
    End Sub


    ''' <summary>
    ''' Returns False at the first failed check: the drawing flag, then the component count, then
    ''' the shape parameters, then every component endpoint.
    ''' </summary>
    Public Overridable Function ValidForDrawing() As Boolean Implements IAdvancedDrawingParametric.ValidForDrawing
        If DrawParametric = False Then Return False

        ' A Shape alone is not enough; Components must already be filled, for example by
        ' Recalculate, or the object is not drawable.
        If Me.Components.Count <= 0 Then     'There's no simple or extended shape defined and no components therefore we have no info about this room
            Return False
        End If

        ' Shape parameters are checked only for extended shapes, and Width and Height must be
        ' strictly positive.
        If Me.Shape <> ExtendedShapes.NotSpecified Then
            If Me.Width <= 0 Then Return False
            If Me.Height <= 0 Then Return False

            Select Case Me.Shape 'If it has an extended shape make sure that its values are within range
                ' HeadLength must lie in [0, Width]; with Width 10 and HeadLength 12 this returns
                ' False.
                Case ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner, ExtendedShapes.TruncatedHip
                    If Me.HeadLength < 0 Or Me.HeadLength > Me.Width Then Return False
            End Select

            Select Case Me.Shape 'If it has an extended shape make sure that its values are within range
                ' ClippedCorner and DoubleClippedCorner fall in both groups, so they must satisfy
                ' the HeadLength and ShortSide ranges.
                Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner
                    If Me.ShortSide < 0 Or Me.ShortSide > Me.Height Then Return False
            End Select

            Select Case Me.Shape 'If it has an extended shape make sure that its values are within range
                Case ExtendedShapes.Eyebrow
                    ' An eyebrow needs a radius of at least half the width; with Width 10, Radius
                    ' 4 fails because 4 < 5.
                    If Me.Radius < Me.Width / 2 Then Return False
            End Select
        End If

        'Make sure that none of the components have undefined or impossible points
        For Each comp As IComponent In Me.Components

            Dim coordToBeChecked As PointD

            ' Or does not short-circuit, so all four NaN/infinity tests run; any one failing
            ' coordinate rejects the whole shape.
            coordToBeChecked = comp.StartPoint
            If Double.IsNaN(coordToBeChecked.X) Or Double.IsInfinity(coordToBeChecked.X) Or Double.IsNaN(coordToBeChecked.Y) Or Double.IsInfinity(coordToBeChecked.Y) Then Return False

            coordToBeChecked = comp.EndPoint
            If Double.IsNaN(coordToBeChecked.X) Or Double.IsInfinity(coordToBeChecked.X) Or Double.IsNaN(coordToBeChecked.Y) Or Double.IsInfinity(coordToBeChecked.Y) Then Return False


        Next
        Return True
    End Function

    Public Overridable Function DrawComponentBreakout() As ArrayList Implements IAdvancedDrawingParametric.DrawComponentBreakout
        ' The default point is offset 5 units past the right edge and 5 below StartY minus Height;
        ' StartX 0, Width 20, StartY 0, Height 10 gives (25, -15).
        Return Me.DrawComponentBreakout(Me.StartX + Me.Width + 5, Me.StartY - Me.Height - 5, False, Nothing)
    End Function

    Public Overridable Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double) As ArrayList Implements IAdvancedDrawingParametric.DrawComponentBreakout
        Return Me.DrawComponentBreakout(XLocation, YLocation, False, Nothing)
    End Function

    Public Overridable Function DrawComponentBreakout(ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList Implements IAdvancedDrawingParametric.DrawComponentBreakout
        Return Me.DrawComponentBreakout(Me.StartX + Me.Width + 5, Me.StartY - Me.Height - 5, DrawReporting, ReportingSettings)
    End Function
    ''' <summary>
    ''' The result holds the DrawMeLayers layers first and, when DrawReporting is set, the single
    ''' report layer last.
    ''' </summary>
    Public Overridable Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList Implements IAdvancedDrawingParametric.DrawComponentBreakout
        Dim oReturnArray As New ArrayList

        oReturnArray.AddRange(Me.DrawMeLayers(Nothing))

        If DrawReporting Then
            oReturnArray.AddRange(Me.DrawDimensionReports(ReportingSettings))
        End If

        Return oReturnArray
    End Function

    ''' <summary>
    ''' Concatenates each adorner's layers in the collection's enumeration order.
    ''' </summary>
    Public Overridable Function DrawAdorners() As ArrayList Implements IAdvancedDrawingParametric.DrawAdorners
        Dim oReturnArray As New ArrayList
        For Each item As KeyValuePair(Of String, AADPAdorner) In Me.Adorners
            oReturnArray.AddRange(item.Value.DrawMeLayers(Nothing))
        Next
        Return oReturnArray
    End Function
    ''' <summary>
    ''' DrawAdorners does not raise this event, so callers that want listeners notified must call
    ''' this first.
    ''' </summary>
    Public Sub OnBeforeDrawAdorners()
        RaiseEvent BeforeDrawAdpAdorners(Me)
    End Sub

    ''' <summary>
    ''' Each detail draws against this object, so it can read the parent's current dimensions and
    ''' components.
    ''' </summary>
    Public Function DrawDrawingDetails() As ArrayList Implements IAdvancedDrawingParametric.DrawDrawingDetails
        Dim oReturnArray As New ArrayList
        For Each item As KeyValuePair(Of String, AADPDrawingDetail) In Me.DrawingDetails
            oReturnArray.AddRange(item.Value.DrawMe(Me))
        Next
        Return oReturnArray
    End Function

    ''' <summary>
    ''' Always returns exactly one layer, which is empty when no report flag is set.
    ''' </summary>
    Public Overridable Function DrawDimensionReports(ByVal ReportLocations As StandardDimensionReportingLocations) As System.Collections.ArrayList Implements IAdvancedDrawingParametric.DrawDimensionReports
        Dim oReturnArray As New ArrayList

        Dim oReportLayer As New LayerContainer("Dimension Reporting")

        ' The width label sits 2 units below StartY and the height label 2 units left of StartX.
        ' Math.Round rounds midpoints to even, so 2.5 with zero decimals shows 2.
        If ReportLocations.Width Then oReportLayer.AddPrime(New DrawDimensionLine(Convert.ToSingle(Me.StartX), Convert.ToSingle(Me.StartY - 2), Convert.ToSingle(Me.StartX + Me.Width), Convert.ToSingle(Me.StartY - 2), 0, "Width: " & Math.Round(Me.Width, ReportLocations.DecimalTolerance).ToString, 10, Drawing.Color.White, "Arial", 0, DimensionOrientation.Horizontal, True))
        If ReportLocations.Height Then oReportLayer.AddPrime(New DrawDimensionLine(Convert.ToSingle(Me.StartX - 2), Convert.ToSingle(Me.StartY), Convert.ToSingle(Me.StartX - 2), Convert.ToSingle(Me.StartY + Me.Height), 0, "Height: " & Math.Round(Me.Height, ReportLocations.DecimalTolerance).ToString, 10, Drawing.Color.White, "Arial", 0, DimensionOrientation.Vertical, True))
        ' The radius line starts at corner (StartX+Width, StartY+Height) and runs 20 units along
        ' X. The shape name is drawn as a vertical label 50 units right of StartX.
        If ReportLocations.Radius Then oReportLayer.AddPrime(New DrawDimensionLine(Convert.ToSingle(Me.StartX + Me.Width), Convert.ToSingle(Me.StartY + Me.Height), Convert.ToSingle(Me.StartX + Me.Width + 20), Convert.ToSingle(Me.StartY + Me.Height), 0, "Radius: " & SharedLibrary.MathHelpers.Round(Me.Radius, ReportLocations.DecimalTolerance, GeneralMath.RoundDirection.Nearest), 10, Drawing.Color.White, "Arial", 0, DimensionOrientation.RadiusDiameter, True))
        If ReportLocations.Shape Then oReportLayer.AddPrime(New DrawDimensionLine(Convert.ToSingle(Me.StartX + 50), Convert.ToSingle(Me.StartY), Convert.ToSingle(Me.StartX + 50), Convert.ToSingle(Me.StartY + Me.Height), 0, Me.Shape.ToString, 10, Drawing.Color.White, "Arial", 0, DimensionOrientation.Vertical, True))

        If ReportLocations.ShowComponentDimensions Then
            For Each Component As IComponent In Me.Components
                Select Case Component.ComponentType
                    Case ComponentTypes.Line
                        ' The line's own vector is rebuilt as a unit vector turned a quarter turn
                        ' by adding PI/2 to its direction. Both endpoints are then moved by that
                        ' vector, so the dimension line runs parallel to the component, one unit
                        ' to its side. Components other than lines get no dimension line.
                        Dim DimensionTextOffsetVector As VectorComponent = DirectCast(Component, LineComponent).GetVector
                        DimensionTextOffsetVector.GenerateFromMagnitudeAndDirection(1, DimensionTextOffsetVector.Direction + PI / 2)

                        Dim DimLineStartPoint As PointD = DimensionTextOffsetVector.GetDestinationPoint(Component.StartPoint)
                        Dim DimLineEndPoint As PointD = DimensionTextOffsetVector.GetDestinationPoint(Component.EndPoint)

                        oReportLayer.AddPrime(New DrawDimensionLine(Convert.ToSingle(DimLineStartPoint.X), Convert.ToSingle(DimLineStartPoint.Y), Convert.ToSingle(DimLineEndPoint.X), Convert.ToSingle(DimLineEndPoint.Y), 0, Math.Round(Component.Length, ReportLocations.DecimalTolerance).ToString, 10, Drawing.Color.White, "Arial", 0, DimensionOrientation.RadiusDiameter, True))
                End Select
            Next
        End If

        oReturnArray.Add(oReportLayer)

        Return oReturnArray
    End Function
    ''' <summary>
    ''' Forces this Room to recalculate its parametric properties
    ''' </summary>
    Public Overridable Sub Recalculate()
        ' A parameterless call treats this object as its own source, with no previous source,
        ' recalculating from current values.
        Me.Recalculate(Me, Nothing, RecalculationDirections.FromCurrent)
    End Sub
    ''' <summary>
    ''' Forces this Room to recalculate its parametric properties
    ''' </summary>
    Public Overridable Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As WeltaRia.PKLibrary.RecalculationDirections)
        ' This will release the memory allocated to the recalculation process
        Me.Limitations = Nothing
        ' With a Shape set, unavailable dimensions are handled first, then components are
        ' regenerated. If generation fails, the old components stay and properties are not
        ' recomputed. Without a Shape, properties come straight from the existing components.
        If Me.Shape <> ExtendedShapes.NotSpecified Then
            Me.HandleUnavailableDimensions(Me.Shape)

            Dim tmpGenerator As New GeneralShapeParametric(Me)

            If tmpGenerator.GenerateComponentsFromShape(tmpGenerator.Shape, False) Then
                ' Clearing before adding replaces the component list outright rather than
                ' appending duplicates.
                Me.Components.Clear()
                Me.Components.AddRange(tmpGenerator.Components)
                Me.RecalcuatePropertiesFromComponents()
            End If
        Else
            Me.RecalcuatePropertiesFromComponents()
        End If

    End Sub
    ''' <summary>
    ''' Recalculates all adorner objects
    ''' </summary>
    Public Overridable Sub RecalculateAdorners() Implements IAdvancedDrawingParametric.RecalculateAdorners

        ' Each value is cast to AAdvacnedDrawingParametric by the loop, so a stored adorner of
        ' another type throws InvalidCastException. Each adorner uses the parameterless
        ' Recalculate.
        For Each oAdorner As AAdvacnedDrawingParametric In Me.Adorners.Values
            oAdorner.Recalculate()
        Next

    End Sub
End Class
