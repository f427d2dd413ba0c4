' Declares a template constraint that reports its kind and raises property change notifications.
' It can be tested with IsConstrained and applied with EnforceConstraint.
Imports System.ComponentModel
Imports WeltaRia.CommonLibrary

''' <summary>
''' ITemplateConstraint interface
''' </summary>
''' <remarks></remarks>
Public Interface ITemplateConstraint
    Inherits INotifyPropertyChanged

#Region "Variables"
    ReadOnly Property TemplateConstraintType() As TemplateConstraintTypes
#End Region

#Region "Functions"
    Function IsConstrained() As Boolean
    ''' <summary>
    ''' Returns a Boolean, separate from the check above.
    ''' </summary>
    Function EnforceConstraint() As Boolean
#End Region

End Interface
