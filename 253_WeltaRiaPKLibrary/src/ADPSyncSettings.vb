' Keeps five sync switches of an advanced drawing parametric in one dictionary keyed by name, all
' starting True. Each property reads its entry and writes it through SetFlag, which raises
' PropertyChanged with the flag's name. Copy pulls all five from another settings object through
' those same properties. GetSerialization writes the dictionary as attributes of one element, and
' LoadSerialization reads them back by the same keys. The keys, the property names and the
' attribute names must therefore stay the same strings.
Imports System.Xml

''' <summary>
''' Which parts of an advanced drawing parametric sync to what it is assigned (AAdvacnedDrawingParametric.SyncSettings):
''' all on for a new shape. Implements IADPSyncSettings.
''' </summary>
Public Class ADPSyncSettings
    Implements IADPSyncSettings

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' These keys are also the XML attribute names and the event's property names. A getter whose
    ''' string differed from its key would throw KeyNotFoundException from the indexer.
    ''' </summary>
    Private ReadOnly oFlags As New Dictionary(Of String, Boolean) From {
        {"SyncSubUnits", True}, {"SyncDimensions", True}, {"SyncQuestions", True}, {"SyncDrawing", True}, {"SyncDimensionFiltering", True}}

    Private Sub SetFlag(name As String, value As Boolean)
        ' Because an equal value returns here, Copy and LoadSerialization raise PropertyChanged
        ' only for flags whose value actually changes.
        If oFlags(name) = value Then Return
        oFlags(name) = value
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(name))
    End Sub

    Public Property SyncSubUnits As Boolean Implements IADPSyncSettings.SyncSubUnits
        Get
            Return oFlags("SyncSubUnits")
        End Get
        Set(value As Boolean)
            SetFlag("SyncSubUnits", value)
        End Set
    End Property

    Public Property SyncDimensions As Boolean Implements IADPSyncSettings.SyncDimensions
        Get
            Return oFlags("SyncDimensions")
        End Get
        Set(value As Boolean)
            SetFlag("SyncDimensions", value)
        End Set
    End Property

    Public Property SyncQuestions As Boolean Implements IADPSyncSettings.SyncQuestions
        Get
            Return oFlags("SyncQuestions")
        End Get
        Set(value As Boolean)
            SetFlag("SyncQuestions", value)
        End Set
    End Property

    Public Property SyncDrawing As Boolean Implements IADPSyncSettings.SyncDrawing
        Get
            Return oFlags("SyncDrawing")
        End Get
        Set(value As Boolean)
            SetFlag("SyncDrawing", value)
        End Set
    End Property

    Public Property SyncDimensionFiltering As Boolean Implements IADPSyncSettings.SyncDimensionFiltering
        Get
            Return oFlags("SyncDimensionFiltering")
        End Get
        Set(value As Boolean)
            SetFlag("SyncDimensionFiltering", value)
        End Set
    End Property

    ''' <summary>
    ''' A Nothing source changes no flag and gives False. Otherwise the five flags are set one by
    ''' one, so a handler may see some flags copied and others not yet.
    ''' </summary>
    Public Function Copy(SourceSettings As IADPSyncSettings) As Boolean Implements IADPSyncSettings.Copy
        If SourceSettings Is Nothing Then Return False
        SyncSubUnits = SourceSettings.SyncSubUnits
        SyncDimensions = SourceSettings.SyncDimensions
        SyncQuestions = SourceSettings.SyncQuestions
        SyncDrawing = SourceSettings.SyncDrawing
        SyncDimensionFiltering = SourceSettings.SyncDimensionFiltering
        Return True
    End Function

    ''' <summary>One element, ADPSyncSettings, with a True/False attribute a flag.</summary>
    Public Function GetSerialization(ForStandard As Boolean, ForHashCode As Boolean) As String Implements IADPSyncSettings.GetSerialization
        ' Boolean attribute values are written as "true" or "false", for example
        ' SyncSubUnits="true", which Boolean.Parse reads back case-insensitively.
        Dim element As New XElement("ADPSyncSettings")
        For Each flag In oFlags
            element.SetAttributeValue(flag.Key, flag.Value)
        Next
        Return element.ToString(SaveOptions.DisableFormatting)
    End Function

    Public Function LoadSerialization(RootNode As XmlNode, CheckPKUpdate As Boolean) As String Implements IADPSyncSettings.LoadSerialization
        If RootNode Is Nothing OrElse RootNode.Attributes Is Nothing Then Return String.Empty
        ' The keys are copied first because SetFlag writes to the dictionary inside the loop, and
        ' writing to a dictionary while enumerating its own key collection throws.
        For Each name In oFlags.Keys.ToList()
            Dim attribute = RootNode.Attributes(name)
            ' A missing attribute leaves that flag as it was. A value that is not true or false
            ' makes Boolean.Parse throw FormatException, after the flags before it in key order
            ' have already been set.
            If attribute IsNot Nothing Then SetFlag(name, Boolean.Parse(attribute.Value))
        Next
        Return String.Empty
    End Function
End Class
