' Defines a tip-to-tip layer as a parametric drawing object identified by a layer name and a
' tip-to-tip type. It can be tied to a detailed object, whose dimensions and shape decide whether
' this layer's dimensions are shown and locked. Recalculating the layer also recalculates the
' detailed object, unless that object triggered the pass. Name and type are saved as XML elements.
' A generic list type adds first-match lookups by name, by type and by instance, and
' TipToTipLayerADPList is its concrete form over the base layer type.
Imports System.Xml

'DESC: Variable base class for shared features 
Public MustInherit Class ATipToTipLayerADP
    Inherits AEUEFParametric
    Implements ITipToTipLayerADP

#Region "Constructor"

    ''' <summary>
    ''' SubUnitName is copied from LayerName, which is still empty at this point. The named
    ''' constructors copy it again once the name is set. ShownSeparate and UpdateParentADP start
    ''' False.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.SubUnitCreationAttributes.SubUnitName = LayerName
        Me.SubUnitCreationAttributes.SubUnitType = SubUnitTypes.TipToTipLayer
        Me.SubUnitCreationAttributes.ShownSeparate = False
        Me.SubUnitCreationAttributes.UpdateParentADP = False
    End Sub

    ''' <summary>
    ''' Chains to the default constructor first, then sets the name and type. SubUnitName is
    ''' recopied because it is a snapshot, so later LayerName changes do not reach it.
    ''' </summary>
    Public Sub New(ByVal SourceLayerName As String, ByVal SourceTipToTipType As TipToTipTypes)
        Me.New()

        Me.LayerName = SourceLayerName
        Me.TipToTipType = SourceTipToTipType

        Me.SubUnitCreationAttributes.SubUnitName = LayerName

    End Sub

    ''' <summary>
    ''' The offsets are applied last, after the name and type are set.
    ''' </summary>
    Public Sub New(ByVal SourceLayerName As String, ByVal SourceTipToTipType As TipToTipTypes, ByVal SourceOffsetSettings As OffsetSettings)
        Me.New(SourceLayerName, SourceTipToTipType)

        Me.AssignedOffsetSettings = SourceOffsetSettings

    End Sub

#End Region

#Region "Class Interface"

#Region "Properties"

    Private sLayerName As String = String.Empty
    Private oTipToTipType As TipToTipTypes = TipToTipTypes.NotSpecified
    ''' <summary>
    ''' Nothing means there is no detailed object; recalculation then skips it and dimension
    ''' filtering adds nothing beyond the base.
    ''' </summary>
    Private oDetailedADP As AAdvacnedDrawingParametric = Nothing

    Public Property LayerName() As String Implements ITipToTipLayerADP.LayerName
        Get
            Return Me.sLayerName
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so setting Nothing while the
            ' name is empty changes nothing and raises no event.
            If Not Me.sLayerName = Value Then
                Me.sLayerName = Value
                Me.OnPropertyChanged("LayerName")
            End If

        End Set
    End Property

    Public Property TipToTipType() As TipToTipTypes Implements ITipToTipLayerADP.TipToTipType
        Get
            Return Me.oTipToTipType
        End Get
        Set(ByVal Value As TipToTipTypes)
            If Not Me.oTipToTipType = Value Then
                Me.oTipToTipType = Value
                Me.OnPropertyChanged("TipToTipType")
            End If
        End Set
    End Property

    Public Property DetailedADP() As AAdvacnedDrawingParametric Implements ITipToTipLayerADP.DetailedADP
        Get
            Return Me.oDetailedADP
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            ' Compares references, so only assigning a different instance notifies.
            If oDetailedADP IsNot Value Then
                Me.oDetailedADP = Value
                Me.OnPropertyChanged("DetailedADP")
            End If

        End Set
    End Property

#End Region

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'WS-131
        'when the tiptotip layer is recalculated, we want to make sure that the detaila is  recalculated as the layer's detail definition 
        'may have changed.... (the drewArray for tip to tip layer in the detailed layer in a detailed layer is visible)
        If Not Me.DetailedADP Is Nothing AndAlso Me.DetailedADP IsNot LastRecalculationSource Then
            Me.DetailedADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Me.SyncingEnabled Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub

    ''' <summary>
    ''' If the detailed object's current tip-to-tip layer is a different layer, the dimension is
    ''' hidden. Otherwise the dimension takes its Locked value from the detailed object's dimension
    ''' of the same kind. In every case a shape mismatch then forces Locked to True, overriding any
    ''' copied value.
    ''' </summary>
    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As Dimension)

        MyBase.FilterAssignedDimension(SourceDimension)

        'Apply the assigned detailed definitions Dimension Locks, if necessary
        If Not Me.DetailedADP Is Nothing Then
            'Make sure that the detailed layers layer name shoudl match the current layer name
            'WS-164 - Need to compare CurrentTipToTipLayer Name of Detailed ADP with LayerName of Tip-to-Tip ADP
            If CType(Me.DetailedADP, AEUEFParametric).CurrentTipToTipLayerName <> Me.LayerName Then

                'Detailed Layer does not match the current ttt layer... make this dimension NOT VISIBLE
                SourceDimension.Visible = False

            Else

                'Detailed layer does match the current, look for lock settings
                Dim DetailedADPDimCollection As DimensionList = Nothing

                ' Only a window, windowset or window group supplies dimensions; any other assigned
                ' type leaves the collection Nothing, so no lock is copied.
                Select Case Me.DetailedADP.AssignedType
                    Case ADPAssignedItemTypes.Window
                        DetailedADPDimCollection = Me.DetailedADP.AssignedWindow.Dimensions
                    Case ADPAssignedItemTypes.Windowset
                        DetailedADPDimCollection = Me.DetailedADP.AssignedWindowset.Dimensions
                    Case ADPAssignedItemTypes.WindowGroup
                        DetailedADPDimCollection = Me.DetailedADP.AssignedWindowGroup.Dimensions
                End Select

                If Not DetailedADPDimCollection Is Nothing Then

                    Dim MatchingDimension As Dimension = Nothing

                    ' The first dimension with the same MeasurementKind wins; later ones of the
                    ' same kind are ignored.
                    For Each dim1 As Dimension In DetailedADPDimCollection
                        If SourceDimension.MeasurementKind = dim1.MeasurementKind Then
                            MatchingDimension = dim1
                            Exit For
                        End If
                    Next

                    If Not MatchingDimension Is Nothing Then
                        SourceDimension.Locked = MatchingDimension.Locked
                    End If

                End If
            End If

            ' Runs whether or not the dimension was just hidden. For example, a copied Locked of
            ' False becomes True when the shapes differ.
            If Me.Shape <> Me.DetailedADP.Shape Then
                'If the shapes do not match, then lock the dimension
                SourceDimension.Locked = True
            End If

        End If

    End Sub

    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        ' Adds a "Tip-to-Tip Offsets" entry with no target after the base bindings are rebuilt.
        Me.PropertyToOther.Add("Tip-to-Tip Offsets", Nothing)
    End Sub

    ''' <summary>
    ''' Both values are always written: the name as plain text and the type as its integer.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("LayerName")
        Writer.WriteAttributeString(SerializationAttributeValue, Me.LayerName)
        Writer.WriteEndElement()

        Writer.WriteStartElement("TipToTipType")
        Writer.WriteAttributeString(SerializationAttributeValue, CInt(Me.TipToTipType).ToString)
        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' LayerName is taken as stored text. TipToTipType goes through CInt, which throws on
    ''' non-numeric text and does not check that the enum member is defined.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim oStandardAlerts As String = ""

        Select Case SourceNode.Name
            Case "LayerName"
                Me.LayerName = FoundStandardValue
            Case "TipToTipType"
                Me.TipToTipType = CType(CInt(FoundStandardValue), TipToTipTypes)
            Case Else
                oStandardAlerts &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return oStandardAlerts

    End Function

#End Region

End Class

<Serializable()> _
Public Class TipToTipLayerADP
    Inherits ATipToTipLayerADP

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal SourceLayerName As String, ByVal SourceTipToTipType As TipToTipTypes)
        MyBase.New(SourceLayerName, SourceTipToTipType)

    End Sub

    Public Sub New(ByVal SourceLayerName As String, ByVal SourceTipToTipType As TipToTipTypes, ByVal SourceOffsetSettings As OffsetSettings)
        MyBase.New(SourceLayerName, SourceTipToTipType, SourceOffsetSettings)

    End Sub

End Class

'DESC: Variable List of class list for shared features 
Public MustInherit Class ATipToTipLayerADPList(Of T As ATipToTipLayerADP)
    Inherits List(Of T)
    Implements ITipToTipLayerADPList(Of T)

    ''' <summary>
    ''' Protected, so only derived list types can be created.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Linear search that returns the first layer whose name matches exactly. On a miss it returns
    ''' False and leaves TargetTipToTipLayerADP as the caller passed it.
    ''' </summary>
    Public Function FindByLayerName(ByVal SourceLayerName As String, ByRef TargetTipToTipLayerADP As ITipToTipLayerADP) As Boolean Implements ITipToTipLayerADPList(Of T).FindByLayerName
        For Each ttt As ITipToTipLayerADP In Me
            If ttt.LayerName = SourceLayerName Then
                TargetTipToTipLayerADP = ttt
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' First match in list order; with two layers of the same type, the earlier one is returned.
    ''' </summary>
    Public Function FindByTipToTipType(ByVal SourceTipToTipType As TipToTipTypes, ByRef TargetTipToTipLayerADP As ITipToTipLayerADP) As Boolean Implements ITipToTipLayerADPList(Of T).FindByTipToTipType
        For Each ttt As ITipToTipLayerADP In Me
            If ttt.TipToTipType = SourceTipToTipType Then
                TargetTipToTipLayerADP = ttt
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the same array as List.ToArray, exposed under the interface's ToArray.
    ''' </summary>
    Public Overloads Function ToArray() As T() Implements ITipToTipLayerADPList(Of T).ToArray
        Return MyBase.ToArray
    End Function

    ''' <summary>
    ''' Matches by reference identity, so a separate layer with equal content does not count.
    ''' </summary>
    Public Function ContainsADP(ByVal SourceADP As AAdvacnedDrawingParametric) As Boolean Implements ITipToTipLayerADPList(Of T).ContainsADP
        For Each ttt As ATipToTipLayerADP In Me
            If ttt Is SourceADP Then Return True
        Next

        Return False
    End Function

End Class


<Serializable()> _
Public Class TipToTipLayerADPList
    Inherits ATipToTipLayerADPList(Of ATipToTipLayerADP)

    Public Sub New()
        MyBase.New()
    End Sub

End Class
