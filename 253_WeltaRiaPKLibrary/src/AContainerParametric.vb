''' <summary>
''' Abstract parametric that always reports itself as a container and adds a ForceChildConform flag,
''' True by default, whose setter raises a property change notification. CopyFromExisting adds that
''' flag to the base copy when the source is also a container, and Clone narrows the base clone to
''' this type.
''' </summary>
Public MustInherit Class AContainerParametric
    Inherits AAdvacnedDrawingParametric

    Private bForceChildConform As Boolean = True

    Public Sub New()
    End Sub

    Public Property ForceChildConform() As Boolean
        Get
            Return bForceChildConform
        End Get
        Set(ByVal value As Boolean)
            bForceChildConform = value
            OnPropertyChanged("ForceChildConform")
        End Set
    End Property

    Public Overrides ReadOnly Property IsContainerParametric() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        ' TryCast yields Nothing for a source that is not a container, so only the base fields are
        ' copied in that case.
        Dim oSource As AContainerParametric = TryCast(SourceObject, AContainerParametric)
        If oSource IsNot Nothing Then
            ForceChildConform = oSource.ForceChildConform
        End If
    End Sub

    ''' <summary>
    ''' Copies through the base Clone, which builds the derived type from GetClonedInstance.
    ''' </summary>
    Public Function Clone() As AContainerParametric
        Return DirectCast(MyBase.Clone(), AContainerParametric)
    End Function

End Class
