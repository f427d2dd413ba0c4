' Declares a list of recalculation errors that adds two members on top of the generic list,
' collection and enumeration contracts it inherits.
Imports WeltaRia.CommonLibrary

''' <summary>
''' IDimensioningTemplateRecalculateErrorList interface
''' </summary>
''' <remarks></remarks>
Public Interface IDimensioningTemplateRecalculateErrorList
    Inherits IList(Of IDimensioningTemplateRecalculateError)
    Inherits IEnumerable(Of IDimensioningTemplateRecalculateError)
    Inherits ICollection(Of IDimensioningTemplateRecalculateError)

#Region "Functions"
    ''' <summary>
    ''' Returns one String for the whole list, in contrast to the per-entry Message property.
    ''' </summary>
    Function GetOverallMessage() As String
    ''' <summary>
    ''' Returns the entries as an array typed to the error interface.
    ''' </summary>
    Function ToArray() As IDimensioningTemplateRecalculateError()
#End Region
End Interface
