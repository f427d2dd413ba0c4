Imports WeltaRia.CommonLibrary

Public Interface IRadiusTypeTemplateConstraint
    Inherits ITemplateConstraint

#Region "Variables"
    ''' <summary>
    ''' ReadOnly only blocks replacing the list. Components can still be added or removed through
    ''' it.
    ''' </summary>
    ReadOnly Property Components() As List(Of RadiusComponent)

    ''' <summary>
    ''' Radius type constraint option
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property RadiusTypeConstraintOption() As RadiusTypeConstraintOptions
#End Region

End Interface
