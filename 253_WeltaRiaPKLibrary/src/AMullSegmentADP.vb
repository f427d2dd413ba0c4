' Represents one piece of a segmented mull. It holds the parametric that bounds it, either as a
' live reference or, after loading, only as a Guid that RegisterReferences later resolves by
' scanning the registered ADPs, so loading must come before reference registration. It also holds
' a back-reference to the segmented mull that owns it, and recalculations other than FromCurrent
' are forwarded there as FromChild so the owner can re-span itself. Sync along the axis the owner
' divides is suppressed: width and X for vertical mulls, height and Y for horizontal ones.
Imports WeltaRia.UDFLibrary.ADPRawStorage
Imports System.Xml
Imports WeltaRia.CommonLibrary
Imports ZALDETIA.Debug

Public Class AMullSegmentADP
    Inherits AMullADP

#Region "  Private and Protected Members  "
    ''' <summary>
    ''' The bounding reference and its Guid are two forms of the same link; the Guid is used only
    ''' while the reference is Nothing.
    ''' </summary>
    Private oBoundingADP As AAdvacnedDrawingParametric = Nothing
    Private gBoundingADPID As Guid = Guid.Empty
    Private m_oSegmentedADP As AAdvacnedDrawingParametric = Nothing
#End Region
#Region "  Public Properties  "
    Public Property BoundingADP() As AAdvacnedDrawingParametric
        Get
            Return oBoundingADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            If oBoundingADP IsNot value Then
                oBoundingADP = value
                OnPropertyChanged("BoundingADP")
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Once BoundingADP is set the getter reports that object's ID and ignores the stored Guid; the
    ''' setter is protected, so outside code links by reference.
    ''' </summary>
    Public Property BoundingADPID() As Guid
        Get
            If IsNothing(BoundingADP) Then
                Return gBoundingADPID
            Else
                Return BoundingADP.ID
            End If
        End Get
        Protected Set(ByVal value As Guid)
            If gBoundingADPID <> value Then
                gBoundingADPID = value
                OnPropertyChanged("BoundingADPID")
            End If
        End Set
    End Property

    Public Property SegmentedADP() As AAdvacnedDrawingParametric
        Get
            Return m_oSegmentedADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            If m_oSegmentedADP IsNot value Then
                m_oSegmentedADP = value
                OnPropertyChanged("SegmentedADP")
            End If
        End Set
    End Property
#End Region

#Region "  Base Class Overrides  "
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' FromCurrent is not forwarded; any other direction reaches the owner as FromChild with
        ' this segment as last source, and the owner takes its cross-axis start from that segment.
        If Not m_oSegmentedADP Is Nothing And (RecalculationDirection <> RecalculationDirections.FromCurrent) Then
            m_oSegmentedADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
        End If

        ' Listeners are notified after the owner has been updated; a window sync is requested only
        ' when syncing is enabled.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case "Width", "StartX"
                ' On a vertical mull the owner's cutting sets this segment's X extent, so Width
                ' and StartX report no sync needed; for example Vertical plus "Width" returns
                ' False without asking the base.
                If MullOrientation = ParadigmPlus.MullOrientations.Vertical Then Return False
            Case "Height", "StartY"
                If MullOrientation = ParadigmPlus.MullOrientations.Horizontal Then Return False
        End Select

        Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
    End Function

    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        Select Case PropertyName
            Case "Width", "StartX"
                ' The same axis rule as in IsSyncRequiredForOther applies to pushing here and to
                ' pulling below.
                If MullOrientation = ParadigmPlus.MullOrientations.Vertical Then Return
            Case "Height", "StartY"
                If MullOrientation = ParadigmPlus.MullOrientations.Horizontal Then Return
        End Select

        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
    End Sub

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            Case "Width", "StartX"
                If MullOrientation = ParadigmPlus.MullOrientations.Vertical Then Return
            Case "Height", "StartY"
                If MullOrientation = ParadigmPlus.MullOrientations.Horizontal Then Return
        End Select

        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
    End Sub

#End Region

#Region "  Serialization - Common Code - Do Not Modify  "

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        ' Only a resolved reference is written, so a Guid that was loaded but never resolved is
        ' not written back.
        If Not BoundingADP Is Nothing Then
            Writer.WriteStartElement("BoundingADPID", Nothing)
            Writer.WriteAttributeString(SerializationAttributeValue, BoundingADP.ID.ToString())
            Writer.WriteEndElement()
        End If
    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim LoadResults As String = ""
        Select Case SourceNode.Name
            Case "BoundingADPID"
                ' The Guid constructor throws on malformed text; the Guid is kept until
                ' RegisterReferences resolves it.
                BoundingADPID = New Guid(FoundStandardValue)
            Case Else
                LoadResults &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return LoadResults
    End Function
#End Region

#Region " Register References - Common Code - Do Not Modify "

    Public Overrides Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings)
        MyBase.RegisterReferences(Settings)

        ' Resolution runs only when no reference is set and a Guid is known; the first ADP with a
        ' matching ID wins, and with no match the link stays unresolved while the Guid is kept.
        If (BoundingADP Is Nothing AndAlso BoundingADPID <> Guid.Empty) Then
            For Each oADP As WeltaRia.PKLibrary.AAdvacnedDrawingParametric In Settings.ADPs
                If oADP.ID = BoundingADPID Then
                    BoundingADP = DirectCast(oADP, WeltaRia.PKLibrary.AAdvacnedDrawingParametric)
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

End Class
