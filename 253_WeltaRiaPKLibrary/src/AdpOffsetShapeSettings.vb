' Holds three offset-shape options: an AdpOffsetShapeVersion value, a flag for restricting arcs
' and a flag for updating assigned offsets. The parameterless constructor sets RestrictNothing,
' False and True. The copy constructor reads another instance's three properties, after which the
' two objects change independently.
#Region " Offset Shape Settings class"

Public Class AdpOffsetShapeSettings
    Private _offsetShapeLogic As AdpOffsetShapeVersion
    Private _restrictArcs As Boolean
    Private _updateAssignedOffsets As Boolean

#Region " Constructors, Property Accessors "

    Public Sub New()
        Me._offsetShapeLogic = AdpOffsetShapeVersion.RestrictNothing 'Given default value
        Me._restrictArcs = False 'Given default value
        Me._updateAssignedOffsets = True 'Given default value
    End Sub

    ''' <summary>
    ''' Passing Nothing fails with a NullReferenceException at the first property read.
    ''' </summary>
    Public Sub New(settings As AdpOffsetShapeSettings)
        Me._offsetShapeLogic = settings.OffsetShapeLogic
        Me._restrictArcs = settings.RestrictArcs
        Me._updateAssignedOffsets = settings.UpdateAssignedOffsets
    End Sub


    Public Property OffsetShapeLogic() As AdpOffsetShapeVersion
        Get
            Return Me._offsetShapeLogic
        End Get
        Set(value As AdpOffsetShapeVersion)
            Me._offsetShapeLogic = value
        End Set
    End Property

    Public Property RestrictArcs() As Boolean
        Get
            Return Me._restrictArcs
        End Get
        Set(value As Boolean)
            Me._restrictArcs = value
        End Set
    End Property

    Public Property UpdateAssignedOffsets() As Boolean
        Get
            Return Me._updateAssignedOffsets
        End Get
        Set(value As Boolean)
            Me._updateAssignedOffsets = value
        End Set
    End Property

#End Region

End Class

#End Region
