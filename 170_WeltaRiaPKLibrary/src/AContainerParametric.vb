''' <summary>
''' Abstract base for parametrics that contain other parametrics. It adds a ForceChildConform flag,
''' which defaults to True, is copied along with the base properties and is announced through
''' OnPropertyChanged. IsContainerParametric always answers True. Clone is declared Shadows and
''' always throws, so each concrete subclass has to supply its own Clone.
''' </summary>
Public MustInherit Class AContainerParametric
    Inherits AAdvacnedDrawingParametric

#Region "Constructors"

    Public Sub New()
        MyBase.New()

    End Sub

#End Region

#Region "Properties"

    Private bForceChildConform As Boolean = True
    Public Property ForceChildConform() As Boolean
        Get
            Return bForceChildConform
        End Get
        Set(ByVal value As Boolean)
            bForceChildConform = value
            OnPropertyChanged("ForceChildConform")
        End Set
    End Property

    Public Overrides ReadOnly Property IsContainerParametric() As Object
        Get
            Return True
        End Get
    End Property

#End Region

#Region "Functions"

    Public Sub CopyFromExisting(ByVal SourceObject As AContainerParametric)
        MyBase.CopyFromExisting(SourceObject)
        ForceChildConform = SourceObject.ForceChildConform
    End Sub

    Public Shadows Function Clone() As AContainerParametric
        Throw New Exception("Cannot Clone Abstract Class ""AContainerParametric""")
    End Function

#End Region

End Class
