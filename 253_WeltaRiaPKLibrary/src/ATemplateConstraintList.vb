Imports WeltaRia.Interface

''' <summary>
''' Represents the foundation of a list of template constraints
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ATemplateConstraintListBase(Of T As ITemplateConstraint)
    Inherits List(Of T)
    Implements ITemplateConstraintListBase(Of T)

#Region "Overrides"

    ''' <summary>
    ''' Returns the current items as an array of the specified type
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Function ToArray() As T() Implements ITemplateConstraintListBase(Of T).ToArray
        ' This hides List(Of T).ToArray and returns the same typed array of items, in list
        ' order.
        Return MyBase.ToArray
    End Function

#End Region

End Class

''' <summary>
''' Overrides of default ITemplateConstraintList
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ATemplateConstraintList
    Inherits ATemplateConstraintListBase(Of ITemplateConstraint)
    Implements ITemplateConstraintList

End Class

''' <summary>
''' Represents a collection of template constraints
''' </summary>
''' <remarks></remarks>
Public Class TemplateConstraintList
    Inherits ATemplateConstraintList
End Class
