' Models one segment of a segmented mull, holding a reference to a bounding drawing parametric and
' to the owning segmented ADP, and narrowing the mull's sync rules. The bounding reference is
' saved to XML as its ID and loaded back as a bare Guid. RegisterReferences then resolves that
' Guid to an object, so it must run after loading. On recalculation the segment notifies its owner
' as a child change unless the direction is FromCurrent, then raises its own recalculated event
' and requests a window sync when syncing is enabled.
Option Explicit On
Option Strict On

Imports System.Xml
''' <summary>
''' Represents a segment of a segmented mull
''' </summary>
''' <remarks></remarks>
Public Class AMullSegmentADP
    Inherits AMullADP


#Region " Fields "
    ''' <summary>
    ''' Resolved bounding object; while it is Nothing, BoundingADPID falls back to gBoundingADPID.
    ''' </summary>
    Private oBoundingADP As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' ID read from XML before the object can be resolved; Guid.Empty means there is nothing to
    ''' look up.
    ''' </summary>
    Private gBoundingADPID As Guid = Guid.Empty
    ''' <summary>
    ''' Owning segmented ADP, set by ASegmentedMullADP when the segment is added and cleared when it
    ''' is removed; recalculations are forwarded to it.
    ''' </summary>
    Private m_oSegmentedADP As AAdvacnedDrawingParametric = Nothing
#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the BoundingADP of the system mull segment
    ''' </summary>
    ''' <value>An ADP</value>
    ''' <returns>AAdvacnedDrawingParametric</returns>
    Public Property BoundingADP() As AAdvacnedDrawingParametric
        Get
            Return Me.oBoundingADP
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            ' Compares by reference, so assigning the same object again raises no PropertyChanged.
            If Me.oBoundingADP Is Value Then Exit Property
            Me.oBoundingADP = Value
            OnPropertyChanged("BoundingADP")
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the BoundingADPID of the system mull segment
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BoundingADPID() As Guid
        Get
            ' Once the bounding object is resolved, its own ID is returned rather than the stored
            ' Guid.
            If IsNothing(Me.BoundingADP) Then
                Return Me.gBoundingADPID
            Else
                Return Me.BoundingADP.ID
            End If
        End Get
        Protected Set(ByVal Value As Guid)
            If Me.gBoundingADPID <> Value Then
                Me.gBoundingADPID = Value
                OnPropertyChanged("BoundingADPID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the SegmentedADP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SegmentedADP() As AAdvacnedDrawingParametric
        Get
            Return Me.m_oSegmentedADP
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            If Me.m_oSegmentedADP Is Value Then Exit Property
            Me.m_oSegmentedADP = Value
            OnPropertyChanged("SegmentedADP")
        End Set
    End Property
#End Region

#Region " Base Class Method Overrides "
    ''' <summary>
    ''' Recalculates the segmented ADP
    ''' </summary>
    ''' <param name="RecalculationSource">AAdvacnedDrawingParametric</param>
    ''' <param name="LastRecalculationSource">AAdvacnedDrawingParametric</param>
    ''' <param name="RecalculationDirection">EventArguments</param>
    ''' <remarks></remarks>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'call the base
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Recalculate the parent
        If Not Me.m_oSegmentedADP Is Nothing And Not RecalculationDirection = RecalculationDirections.FromCurrent Then
            ' Passes Me with FromChild, so the parent rebuilds its extent from its segments
            ' instead of re-fitting them.
            Me.m_oSegmentedADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
        End If

        'Raise Recalculate
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        ' Along the mull's run (X and width for horizontal, Y and height for vertical), the
        ' segment's extent is not synced; all other properties follow the base rules.
        Select Case PropertyName
            Case "Width", "StartX"
                If MullOrientation = MullOrientations.Horizontal Then Return False
            Case "Height", "StartY"
                If MullOrientation = MullOrientations.Vertical Then Return False
        End Select
        Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
    End Function

    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        ' Same exclusions as IsSyncRequiredForOther, so the check and the actual transfer agree.
        Select Case PropertyName
            Case "Width", "StartX"
                If MullOrientation = MullOrientations.Horizontal Then Exit Sub
            Case "Height", "StartY"
                If MullOrientation = MullOrientations.Vertical Then Exit Sub
        End Select
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
    End Sub

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        ' Same exclusions again for the incoming direction.
        Select Case PropertyName
            Case "Width", "StartX"
                If MullOrientation = MullOrientations.Horizontal Then Exit Sub
            Case "Height", "StartY"
                If MullOrientation = MullOrientations.Vertical Then Exit Sub
        End Select
        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
    End Sub
#End Region

#Region " XML Methods "

    ''' <summary>
    ''' Adds all required custom serialization data to the stream writer.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        ' Only a resolved bounding object is written, as its ID.
        If Not Me.BoundingADP Is Nothing Then
            Writer.WriteStartElement("BoundingADPID")
            Writer.WriteAttributeString("Value", Me.BoundingADP.ID.ToString)
            Writer.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Loads all of the XML data specific to this mull Segments ADP
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReturn As String = ""

        Select Case SourceNode.Name
            Case "BoundingADPID"
                ' New Guid throws on text that is not a Guid. The ID is only stored here, and
                ' RegisterReferences turns it into an object later.
                Me.BoundingADPID = New Guid(FoundStandardValue)
            Case Else
                sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select
        Return sReturn
    End Function

    ''' <summary>
    ''' Called to register the references, MUST BE CALLED IN CORRECT ORDER RegisterReferences
    ''' </summary>
    ''' <param name="Settings"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings)
        MyBase.RegisterReferences(Settings)
        ' Runs after base registration, and only when the object is unresolved but an ID is known.
        ' It takes the first ADP in Settings.ADPs with a matching ID and leaves BoundingADP as
        ' Nothing if none matches.
        If Me.BoundingADP Is Nothing AndAlso Not Me.BoundingADPID = Guid.Empty Then
            For Each oADP As AAdvacnedDrawingParametric In Settings.ADPs
                If oADP.ID = Me.BoundingADPID Then
                    Me.BoundingADP = oADP
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region
End Class
