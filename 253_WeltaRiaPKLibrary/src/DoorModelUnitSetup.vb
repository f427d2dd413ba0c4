' Holds a unit's door-model settings and decides whether presets should be processed. The copy
' constructor gives the new instance its own preset list and processing settings.
Imports WeltaRia.DoorModels

Public Class DoorModelUnitSetup
    Public UsesDoorModels As Boolean
    Public ModelBackendNameQuestionName As String
    Public ModelDisplayNameQuestionName As String
    Public ModelBackendName As String
    Public Model As DoorModel
    Public CustomizeModel As Boolean
    Public Presets As PresetList
    Public PresetProcessingSettings As PresetProcessingSettings

    Public ReadOnly Property ShouldProcessPresets As Boolean
        Get
            ' Presets are processed only when door models are in use, the model is not customized,
            ' and at least one preset exists. A Nothing list counts as empty.
            If Not Me.UsesDoorModels OrElse Me.CustomizeModel OrElse Me.Presets Is Nothing OrElse Me.Presets.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Presets are cloned only when present, so a Nothing list stays Nothing instead of being
    ''' dereferenced. PresetProcessingSettings is rebuilt through its own copy constructor.
    ''' </summary>
    Public Sub New(ByVal original As DoorModelUnitSetup)
        Me.CustomizeModel = original.CustomizeModel
        Me.Model = original.Model
        Me.ModelBackendName = original.ModelBackendName
        Me.ModelBackendNameQuestionName = original.ModelBackendNameQuestionName
        Me.ModelDisplayNameQuestionName = original.ModelDisplayNameQuestionName
        Me.PresetProcessingSettings = New PresetProcessingSettings(original.PresetProcessingSettings)
        If original.Presets Is Nothing Then
            Me.Presets = Nothing
        Else
            Me.Presets = original.Presets.DeepClone
        End If
        Me.UsesDoorModels = original.UsesDoorModels
    End Sub

End Class
