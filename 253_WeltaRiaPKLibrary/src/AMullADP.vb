' Base for mull parametrics: each instance sits on the "Mull" drawing layer at draw order 1000
' with history enabled, and carries an orientation and a mull type. When the assigned item type is
' Mull, MullType is tied to the assigned mull through the base sync protocol:
' IsSyncRequiredForOther decides whether the values differ, SyncToAssignedOther pushes this
' object's value and SyncFromAssignedOther pulls the assigned one. A mull of type None draws no
' layers. Orientation is written to XML as an integer and read back in LoadCustomSerialization,
' which hands every other node to the base class.
Imports WeltaRia
Imports WeltaRia.UDFLibrary.ADPRawStorage
Imports System.Xml
Imports WeltaRia.CommonLibrary
Imports System.Drawing
Imports ZALDETIA.Debug

Public MustInherit Class AMullADP
    Inherits AEUEFParametric

#Region "  Constructor  "
    Public Sub New()
        DrawingSettings.LayerName = "Mull"
        DrawingSettings.LayerDrawOrder = 1000
        HistoryEnabled = True
    End Sub
#End Region
#Region "  Private and Protected Members  "
    ''' <summary>
    ''' Orientation starts at the enum's default value; type starts as Standard, so DrawMeLayers
    ''' defers to the base drawing until the type is set to None.
    ''' </summary>
    Private m_eOrientation As MullOrientations
    Private m_oMullType As MullTypes = MullTypes.Standard

#End Region
#Region "  Public Properties  "
    Public Property MullOrientation() As MullOrientations
        Get
            Return m_eOrientation
        End Get
        Set(ByVal value As MullOrientations)
            ' Assigning the current value is ignored, so change notification fires only on a real
            ' change.
            If m_eOrientation <> value Then
                m_eOrientation = value
                OnPropertyChanged("MullOrientation")
            End If
        End Set
    End Property

    Public Property MullType() As MullTypes
        Get
            Return m_oMullType
        End Get
        Set(ByVal value As MullTypes)
            If m_oMullType <> value Then
                m_oMullType = value
                OnPropertyChanged("MullType")
            End If
        End Set
    End Property
#End Region
#Region "  Private and Protected Methods  "
    ''' <summary>
    ''' MullType is registered as a bound property only for Mull assignments; its stored value is
    ''' Nothing, and the sync overrides below read the assigned mull directly.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        If AssignedType = ADPAssignedItemTypes.Mull Then
            PropertyToOther.Add("MullType", Nothing)
        End If
    End Sub

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
        If AssignedType = ADPAssignedItemTypes.Mull Then
            Select Case PropertyName
                Case "MullType"
                    MullType = AssignedMull.MullType
            End Select
        End If
    End Sub

    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
        If AssignedType = ADPAssignedItemTypes.Mull Then
            Select Case PropertyName
                Case "MullType"
                    AssignedMull.MullType = MullType
            End Select
        End If
    End Sub

    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        ' If the base already needs a sync, this returns True without checking MullType.
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True
        If AssignedType = ADPAssignedItemTypes.Mull Then
            Select Case PropertyName
                Case "MullType"
                    If MullType <> AssignedMull.MullType Then Return True
            End Select
        End If
        Return False
    End Function

#End Region
#Region "  Base Class Overrides  "

    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        ' Returning a fresh empty list skips the base drawing entirely, so a None mull adds no
        ' layers and the passed list is never handed on.
        If MullType = MullTypes.None Then Return New ArrayList()
        Return MyBase.DrawMeLayers(oALLayers)
    End Function
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        ' Written after the base elements; the value attribute holds the enum's integer, not its
        ' name.
        Writer.WriteStartElement("MullOrientation", Nothing)
        Writer.WriteAttributeString(SerializationAttributeValue, CInt(MullOrientation).ToString())
        Writer.WriteEndElement()
    End Sub
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim LoadResults As String = ""
        Select Case SourceNode.Name
            Case "MullOrientation"
                ' The text is converted with CInt, so non-numeric text raises an exception rather
                ' than falling back to a default.
                MullOrientation = CType(CInt(FoundStandardValue), MullOrientations)
            Case Else
                LoadResults &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return LoadResults
    End Function
#End Region

End Class
