' Declares a generic list of template constraints, with T restricted to ITemplateConstraint.
Imports WeltaRia.CommonLibrary

''' <summary>
''' ITemplateConstraintListBase interface
''' </summary>
''' <remarks></remarks>
Public Interface ITemplateConstraintListBase(Of T As ITemplateConstraint)
    Inherits IList(Of T)
    Inherits IEnumerable(Of T)
    Inherits ICollection(Of T)

#Region "Functions"
    ''' <summary>
    ''' Returns the entries as a typed T array.
    ''' </summary>
    Function ToArray() As T()
#End Region

End Interface
