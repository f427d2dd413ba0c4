Imports System.ComponentModel
Imports WeltaRia.CommonLibrary

''' <summary>
''' IDimensioningTemplateGenerator interface
''' </summary>
''' <remarks></remarks>
Public Interface IDimensioningTemplateGenerator
    Inherits INotifyPropertyChanged

#Region "Variables"
    ''' <summary>
    ''' Extended shape type associated with this dimensioning template
    ''' </summary>
    Property Shape() As ExtendedShapes

    ''' <summary>
    ''' Window associated with this dimensioning template
    ''' </summary>
    Property AssignedWindow() As AWindow

    ''' <summary>
    ''' Windowset associated with this dimensioning template
    ''' </summary>
    Property AssignedWindowset() As AWindowset

    ''' <summary>
    ''' Window group associated with this dimensioning template
    ''' </summary>
    Property AssignedWindowGroup() As AWindowGroup

    ''' <summary>
    ''' ADP associated with this dimensioning template
    ''' </summary>
    Property AssignedADP() As AAdvacnedDrawingParametric

    ''' <summary>
    ''' List of dimensions, associated with the dimensioning template
    ''' </summary>
    ReadOnly Property AssignedDimensions() As DimensionList
#End Region

#Region "Functions"
    ''' <summary>
    ''' Takes another IDimensioningTemplate as the source and reports the outcome only as a Boolean.
    ''' The signature carries no error detail, so a False result does not say which part failed.
    ''' </summary>
    Function UpdateDimensioningTemplate(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
#End Region
End Interface
