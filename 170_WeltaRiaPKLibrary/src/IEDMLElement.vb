Imports ZALDETIA.Core
Imports System.Drawing.Drawing2D
Imports WeltaRia

Public Interface IEDMLElement

    'Both Functions should be extended with "PropertyName" being the identifier to call to which specific stored value to return or set.
    Function GetPropertyValue(ByVal PropertyName As String) As String
    ''' <summary>
    ''' Values go in as Object but come back from GetPropertyValue as String.
    ''' GetPropertyValueType gives the type a value has.
    ''' </summary>
    Function SetPropertyValue(ByVal PropertyName As String, ByVal PropertyValue As Object) As Boolean

    'Returns the type of the property specified by Property Name.
    Function GetPropertyValueType(ByVal PropertyName As String) As Type


    'Returns ALL component within the element, in the coordinate system of SourceMatrix
    Function GetAllComponents(ByVal SourceMatrix As Matrix) As List(Of IComponent)
    ''' <summary>
    ''' Points are name and point pairs held in a List, so the same name is not prevented from
    ''' appearing twice.
    ''' </summary>
    Function GetAllAnchorPoints(ByVal SourceMatrix As Matrix) As List(Of KeyValuePair(Of String, PointD))
    Function GetAllConnectionPoints(ByVal SourceMatrix As Matrix) As List(Of KeyValuePair(Of String, PointD))

    'Returns the property names which can be used in GetPropertyValue
    Function GetAllTELDATORPropertyNames() As String()

    'Returns the child models of the element
    Function GetChildModels() As List(Of IEDMLElement)

End Interface
