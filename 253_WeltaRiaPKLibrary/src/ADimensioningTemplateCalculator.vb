''' <summary>
''' Base class for templates that can Calcualte one or more drimensions
''' </summary>
Public MustInherit Class ADimensioningTemplateCalculator
    Implements IDimensioningTemplateCalculator
    ''' <summary>
    ''' Builds a generator bound to SourceADP and its shape, recalculates the template from it, then
    ''' writes the results back onto SourceADP. It returns True only when both steps succeed.
    ''' Because of AndAlso, a failed recalculation skips the write-back, so SourceADP is left
    ''' unchanged.
    ''' </summary>
    Public Function ChangeMeasurement(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal ChangedMeasurementType As WeltaRia.MeasurementTypes, ByVal NewValue As Double, ByVal RecalculationErrors As IDimensioningTemplateRecalculateErrorList) As Boolean Implements IDimensioningTemplateCalculator.ChangeMeasurement
        Dim retGenerator As New DimensioningTemplateGenerator
        Dim retChangedMeasurements As New TemplateMeasurementList
        ' Both the parametric and its shape are set before the private overload calls
        ' UpdateDimensioningTemplate on this generator.
        retGenerator.AssignedADP = SourceADP
        retGenerator.Shape = SourceADP.Shape
        If ChangeMeasurement(retGenerator, ChangedMeasurementType, NewValue, retChangedMeasurements, RecalculationErrors) AndAlso UpdateChangedMeasurements(retChangedMeasurements, SourceADP) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Fills a fresh template from the generator and runs Recalculate only if that fill succeeds,
    ''' with problems collected in RecalculationErrors. On success every measurement in the template
    ''' is appended to ChangedMeasurements, not just the ones whose values moved.
    ''' </summary>
    Private Function ChangeMeasurement(ByVal SourceGenerator As IDimensioningTemplateGenerator, ByVal ChangedMeasurementType As WeltaRia.MeasurementTypes, ByVal NewValue As Double, ByVal ChangedMeasurements As ITemplateMeasurementList, ByVal RecalculationErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim retDimensioningTemplate As New DimensioningTemplate
        If SourceGenerator.UpdateDimensioningTemplate(retDimensioningTemplate) AndAlso retDimensioningTemplate.Recalculate(ChangedMeasurementType, NewValue, RecalculationErrors) Then
            For Each tempMeasurement As ITemplateMeasurement In retDimensioningTemplate.TemplateMeasurements
                ChangedMeasurements.Add(tempMeasurement)
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Copies each measurement onto the matching SourceADP property, but only when the values
    ''' differ by more than 0.001. For example, 1200.0004 against a width of 1200 is left alone, so
    ''' setters are not called for rounding noise. Measurement types without a case here are
    ''' ignored, and the result is always True.
    ''' </summary>
    Private Function UpdateChangedMeasurements(ByVal SourceMeasurements As ITemplateMeasurementList, ByVal SourceADP As AAdvacnedDrawingParametric) As Boolean
        Dim tempValue As Double
        For Each tempMeasurement As ITemplateMeasurement In SourceMeasurements
            tempValue = tempMeasurement.GetValue
            Select Case tempMeasurement.MeasurementType
                Case WeltaRia.MeasurementTypes.WidthIdentifier
                    If Math.Abs(tempValue - SourceADP.Width) > 0.001 Then SourceADP.Width = tempValue
                Case WeltaRia.MeasurementTypes.HeightIdentifier
                    If Math.Abs(tempValue - SourceADP.Height) > 0.001 Then SourceADP.Height = tempValue
                Case WeltaRia.MeasurementTypes.ShortSideIdentifier
                    If Math.Abs(tempValue - SourceADP.ShortSide) > 0.001 Then SourceADP.ShortSide = tempValue
                Case WeltaRia.MeasurementTypes.HeadLengthIdentifier
                    If Math.Abs(tempValue - SourceADP.HeadLength) > 0.001 Then SourceADP.HeadLength = tempValue
                Case WeltaRia.MeasurementTypes.RadiusIdentifier
                    If Math.Abs(tempValue - SourceADP.Radius) > 0.001 Then SourceADP.Radius = tempValue
                Case WeltaRia.MeasurementTypes.MinorRadiusIdentifier
                    If Math.Abs(tempValue - SourceADP.MinorRadius) > 0.001 Then SourceADP.MinorRadius = tempValue
                Case WeltaRia.MeasurementTypes.MajorRadiusIdentifier
                    If Math.Abs(tempValue - SourceADP.MajorRadius) > 0.001 Then SourceADP.MajorRadius = tempValue
            End Select
        Next
        Return True
    End Function
End Class
