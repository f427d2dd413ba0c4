Imports WeltaRia
Imports System.Drawing.Drawing2D

Public Interface IEDMLElement
    ''' <summary>
    ''' Returns the value of of a specified ELM property.
    ''' </summary>
    ''' <param name="PropertyName">Must be in format of PropertyName.ChildPropertyName.ChildPropertyName ..., with no capital letters</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPropertyValue(ByVal PropertyName As String) As String
    ''' <summary>
    ''' Sets the value of a specified ELM property.
    ''' </summary>
    ''' <param name="PropertyName">Must be in format of PropertyName.ChildPropertyName.ChildPropertyName ..., with no capital letters</param>
    ''' <param name="PropertyValue">Porperty value to be set</param>
    ''' <returns></returns>
    ''' <remarks>This function should normally return false on failure.  However, failure on a property value set (return of false) can just be a case when the value was already set to the desired value (TELDATOR Object Report deems that a standard "already set" case).  It should, however, also return false when the value should not be assiged by the catalog manager (ie other property is assigned and override everything).</remarks>
    Function SetPropertyValue(ByVal PropertyName As String, ByVal PropertyValue As Object) As Boolean
    ''' <summary>
    ''' Returns the value type of a given property.
    ''' </summary>
    ''' <param name="PropertyName">Must be in format of PropertyName.ChildPropertyName.ChildPropertyName ..., with no capital letters</param>
    ''' <returns></returns>
    ''' <remarks>This should be done as a discrete function with one switch for every potential property to be returned, potentially doing an unusual operation based on either user input or information backstage.  Returns System.String for all unknown entries.</remarks>
    Function GetPropertyValueType(ByVal PropertyName As String) As Type
    ''' <summary>
    ''' Matrix is a mutable System.Drawing.Drawing2D reference type. An implementation that
    ''' transforms it in place changes the caller's instance.
    ''' </summary>
    Function GetAllComponents(ByVal SourceMatrix As Matrix) As List(Of IComponent)
    ''' <summary>
    ''' Returned as a List of pairs rather than a dictionary, so names may repeat and the order is
    ''' kept.
    ''' </summary>
    Function GetAllAnchorPoints(ByVal SourceMatrix As Matrix) As List(Of KeyValuePair(Of String, PointD))
    Function GetAllConnectionPoints(ByVal SourceMatrix As Matrix) As List(Of KeyValuePair(Of String, PointD))
    Function GetAllTELDATORPropertyNames() As String()
    ''' <summary>
    ''' Returns a flat list of child models. Visiting a whole tree needs recursion through each
    ''' child's GetChildModels.
    ''' </summary>
    Function GetChildModels() As List(Of IEDMLElement)
    ' Members its implementers implement.
    Property ConnectionPoints As Dictionary(Of String, PointD)
    Property BaseConnectionPoints As Dictionary(Of String, PointD)
    Function GetLeftMostChild() As AAdvacnedDrawingParametric
    Function GetRightMostChild() As AAdvacnedDrawingParametric
End Interface
