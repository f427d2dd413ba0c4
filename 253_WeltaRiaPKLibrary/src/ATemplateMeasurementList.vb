Imports WeltaRia.Interface

''' <summary>
''' Represents the foundation of a list of template measurements
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ATemplateMeasurementListBase(Of T As ITemplateMeasurement)
    Inherits List(Of T)
    Implements ITemplateMeasurementListBase(Of T)

#Region " Public Interface "

    ''' <summary>
    ''' Returns the first measurement with the specific property value
    ''' </summary>
    ''' <param name="SourceName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindByName(ByVal SourceName As String) As T Implements ITemplateMeasurementListBase(Of T).FindByName
        ' The scan runs in list order and returns the first match. With no match the loop ends
        ' and the function returns the default of T, which is Nothing for reference types.
        For Each constraint As T In Me
            ' This parses as (constraint.Name = SourceName) = True, a plain equality test.
            If constraint.Name = SourceName = True Then Return constraint
        Next
    End Function

    ''' <summary>
    ''' Returns the first measurement with the specific property value
    ''' </summary>
    ''' <param name="SourceMeasurementType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindByMeasurementType(ByVal SourceMeasurementType As WeltaRia.MeasurementTypes) As T Implements ITemplateMeasurementListBase(Of T).FindByMeasurementType
        ' As with FindByName, this returns the first match in list order, or the default of T
        ' when nothing matches.
        For Each constraint As T In Me
            If constraint.MeasurementType = SourceMeasurementType = True Then Return constraint
        Next
    End Function

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Returns the current items as an array of the specified type
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Function ToArray() As T() Implements ITemplateMeasurementListBase(Of T).ToArray
        ' This hides List(Of T).ToArray and returns the same typed array, in list order.
        Return MyBase.ToArray
    End Function

#End Region

End Class

''' <summary>
''' Overrides of default ITemplateMeasurementList
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ATemplateMeasurementList
    Inherits ATemplateMeasurementListBase(Of ITemplateMeasurement)
    Implements ITemplateMeasurementList

End Class

''' <summary>
''' Represents a collection of template measurements
''' </summary>
''' <remarks></remarks>
Public Class TemplateMeasurementList
    Inherits ATemplateMeasurementList
End Class
