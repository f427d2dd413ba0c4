Imports WeltaRia.Interface

''' <summary>
''' Represents the foundation of any constraint
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ATemplateConstraint
    Implements ITemplateConstraint

#Region " Interface "

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        'No op
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns the type of constraint
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property TemplateConstraintType() As TemplateConstraintTypes Implements ITemplateConstraint.TemplateConstraintType
        Get
            Return TemplateConstraintTypes.NotSpecified
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns true if the constraint is violated (i.e. the element needs to be updated)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IsConstrained() As Boolean Implements ITemplateConstraint.IsConstrained
        ' The base returns True so subclasses can chain it with AndAlso. A subclass that does
        ' not override this is always reported as constrained.
        Return True
    End Function

    ''' <summary>
    ''' Returns true if all constraints were successfully enforced
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function EnforceConstraint() As Boolean Implements ITemplateConstraint.EnforceConstraint
        ' The base reports success without changing anything.
        Return True
    End Function

    ''' <summary>
    ''' Raises the Property Changed Event
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        ' Listeners receive this object as the sender and the name of the changed property.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

#End Region

#Region " Events "
    Public Event PropertyChanged(ByVal sender As Object, ByVal EventArgs As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

End Class
