Imports System.Xml

Public MustInherit Class AEUEFParametric
    Inherits AAdvacnedDrawingParametric

#Region " Local Variables "

    ''' <summary>Collection of At Tip To Tip Layers based on "ITipToTipLayerADP".</summary>
    Private oTipToTipLayerBackendList As New TipToTipLayerADPList

    ''' <summary>The current tip 2 tip layer 4 backend.</summary>
    Private oCurrentTipToTipBackendLayer As ATipToTipLayerADP

#End Region

#Region " Constructors "

    Sub New()

        Me.TrackUnhandledAddedChildADPs = True

    End Sub

#End Region

#Region " Interface Properties "

    ''' <summary>The Collection of At Tip To Tip Layers.</summary>
    Private ReadOnly Property TipToTipLayerBackendList() As TipToTipLayerADPList
        Get
            Return oTipToTipLayerBackendList
        End Get
    End Property

#End Region

#Region " Backend Properties "

    ''' <summary>The Current Tip To Tip Layer assoicated with this 'EUEF'.</summary>
    Private Property CurrentTipToTipBackendLayer() As ATipToTipLayerADP
        Get
            Return Me.oCurrentTipToTipBackendLayer
        End Get
        Set(ByVal value As ATipToTipLayerADP)
            ' Assigning the same layer again raises no change notification.
            If Me.oCurrentTipToTipBackendLayer IsNot value Then
                Me.oCurrentTipToTipBackendLayer = value
                Me.OnPropertyChanged("CurrentTipToTipBackendLayer")
            End If
        End Set
    End Property

#End Region

#Region " Front End Properties "


    ''' <summary>The Current Tip to Tip Layers.</summary>
    Public ReadOnly Property TipToTipLayers() As ITipToTipLayerADP()
        Get
            Return oTipToTipLayerBackendList.ToArray
        End Get
    End Property

    ''' <summary>Name of the current Tip to Tip Layer.</summary>
    Public Property CurrentTipToTipLayerName() As String
        Get
            If Me.CurrentTipToTipBackendLayer IsNot Nothing Then
                Return Me.CurrentTipToTipBackendLayer.LayerName
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            Me.SetCurrentTipToTipLayer(value)
        End Set
    End Property

    ''' <summary>Gets and Sets the Current Tip to Tip Layer Type.</summary>
    Public Property CurrentTipToTipLayerType() As TipToTipTypes
        Get
            If Me.CurrentTipToTipBackendLayer IsNot Nothing Then
                Return CurrentTipToTipBackendLayer.TipToTipType
            Else
                ' -1 stands for having no current layer and need not be a defined
                ' TipToTipTypes member.
                Return CType(-1, TipToTipTypes)
            End If
        End Get
        Set(ByVal value As TipToTipTypes)
            Me.SetCurrentTipToTipLayer(value)
        End Set
    End Property

#End Region

#Region " Interface Methods "

    ''' <summary>Adds a Tip to Tip Layer to this EUEF's list.</summary>
    ''' <returns>Indicating success of added the tip to tip layer.</returns>
    Public Function AddTipToTipLayer(ByVal SourceTipToTipLayer As ATipToTipLayerADP) As Boolean
        ' Duplicates are rejected with no event. DetailedADP is set before the added event is
        ' raised, so handlers see the layer already linked.
        If Not Me.TipToTipLayerBackendList.Contains(SourceTipToTipLayer) Then
            Me.TipToTipLayerBackendList.Add(SourceTipToTipLayer)

            SourceTipToTipLayer.DetailedADP = Me

            Me.OnSubParametricAdded(Me, SourceTipToTipLayer)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>Removes a tip to tip layer from this EUEF's list.</summary>
    Public Function RemoveTipToTipLayer(ByVal SourceTipToTipLayer As ATipToTipLayerADP) As Boolean
        If Me.TipToTipLayerBackendList.Contains(SourceTipToTipLayer) Then
            Me.TipToTipLayerBackendList.Remove(SourceTipToTipLayer)

            If Me.CurrentTipToTipBackendLayer Is SourceTipToTipLayer Then
                Me.CurrentTipToTipBackendLayer = Nothing
            End If

            Me.OnSubParametricRemoved(SourceTipToTipLayer)

            Return True
        Else
            Return False
        End If
    End Function

    Public Function ClearTipToTipLayers() As Boolean
        ' Call OnSubParametricRemoved for each of the tip to tips in the collection.
        For Each oTipToTipLayer As ATipToTipLayerADP In Me.TipToTipLayerBackendList
            Me.OnSubParametricRemoved(oTipToTipLayer)
        Next
        Me.TipToTipLayerBackendList.Clear()
        Me.CurrentTipToTipBackendLayer = Nothing
        Return True
    End Function

    ''' <summary>Sets the Current Tip To Tip Layer by Name</summary>
    ''' <param name="SourceLayerName">Name of the "Current Layer" to change to.</param>
    Public Function SetCurrentTipToTipLayer(ByVal SourceLayerName As String) As Boolean
        Dim oTipToTipLayer As ITipToTipLayerADP = Nothing
        If Me.TipToTipLayerBackendList.FindByLayerName(SourceLayerName, oTipToTipLayer) Then
            Me.CurrentTipToTipBackendLayer = TryCast(oTipToTipLayer, ATipToTipLayerADP)

            Return True
        Else
            ' A name that matches no layer clears the current layer instead of keeping the
            ' previous one.
            Me.CurrentTipToTipBackendLayer = Nothing

            Return False
        End If
    End Function

    ''' <summary>Sets the Current Tip To Tip Layer by Type.</summary>
    ''' <param name="SourceTipToTipType">Tip to Tip Type of the layer to set to current.</param>
    Public Function SetCurrentTipToTipLayer(ByVal SourceTipToTipType As TipToTipTypes) As Boolean
        Dim oTipToTipLayer As ITipToTipLayerADP = Nothing
        If Me.TipToTipLayerBackendList.FindByTipToTipType(SourceTipToTipType, oTipToTipLayer) Then
            CurrentTipToTipBackendLayer = TryCast(oTipToTipLayer, ATipToTipLayerADP)

            Return True
        Else
            ' A type that matches no layer clears the current layer instead of keeping the
            ' previous one.
            Me.CurrentTipToTipBackendLayer = Nothing

            Return False
        End If
    End Function

    ''' <summary>Recalculates this EUEF and changes/updates it's appropriate tip to tip layers based on their interpolaters.</summary>
    Protected Overridable Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' When a parent-direction recalculation comes from one of this object's own layers,
        ' this shape is first rebuilt as that layer's offset shape.
        If RecalculationDirection = RecalculationDirections.FromParent Then
            If Me.TipToTipLayerBackendList.ContainsADP(LastRecalculationSource) Then
                Me.SimpleCopyFromExisting(LastRecalculationSource.GenerateOffsetShape(LastRecalculationSource.AssignedOffsetSettings, False))
            End If
        End If

        ' MyBase is used so that the base recalculation runs without re-entering this class's
        ' Recalculate override.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        For Each oTipToTipLayer As ATipToTipLayerADP In Me.TipToTipLayers
            ' Get the new settings for the child which ensures that when the child re-syncs from the parent, it will be in same 
            ' location as before.
            oTipToTipLayer.SimpleCopyFromExisting(Me.GenerateOffsetShape(oTipToTipLayer.AssignedOffsetSettings.GenerateInverseOffsetSettings, False))

            ' Then run the interpolation to the source tip to tips layer.
            oTipToTipLayer.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        Next

    End Sub

    Protected Overridable Sub EUEFManagedFromParentPreRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        Select Case RecalculationDirection
            Case RecalculationDirections.FromCurrent, PKLibrary.RecalculationDirections.FromChild
                ' A change that starts at this object or a child sets HoldSize. A
                ' parent-driven change leaves it as it is.
                Me.HoldSize = True
        End Select

    End Sub

#End Region

#Region " Interface Overrides "

    ''' <summary>
    ''' Standard recalculates this object, then passes the change up to the parent unless the
    ''' call came from the parent, which keeps the parent and child from calling each other in a
    ''' loop. FromParent recomputes this object only when the call comes from the parent;
    ''' otherwise it forwards the change upward. FromChild does nothing here.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        Select Case Me.RecalculationMethod
            Case RecalculationMethods.Standard
                Me.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

                If RecalculationDirection <> PKLibrary.RecalculationDirections.FromParent Then
                    If Me.ParentADP IsNot Nothing Then
                        Me.ParentADP.Recalculate(RecalculationSource, Me, PKLibrary.RecalculationDirections.FromChild)
                    End If
                End If
            Case RecalculationMethods.FromParent
                If RecalculationDirection <> PKLibrary.RecalculationDirections.FromParent Then
                    If Me.ParentADP IsNot Nothing Then
                        If Me.ParentADP.IsValidToRecalculate Then
                            Me.ParentADP.Recalculate(RecalculationSource, Me, PKLibrary.RecalculationDirections.FromChild)
                        End If
                    End If
                Else
                    Me.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
                End If

            Case RecalculationMethods.FromChild
        End Select
    End Sub

    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oResults As New List(Of AAdvacnedDrawingParametric)
        oResults.AddRange(MyBase.GetChildADPs(SearchRecursively))

        For Each oTipToTipLayer As ATipToTipLayerADP In Me.TipToTipLayerBackendList
            oResults.Add(oTipToTipLayer)
            If SearchRecursively Then
                ' Every layer must derive from AEUEFParametric, or this DirectCast throws.
                oResults.AddRange(DirectCast(oTipToTipLayer, AEUEFParametric).GetChildADPs(SearchRecursively))
            End If
        Next

        Return oResults.ToArray

    End Function

    ''' <summary>Saves Custom Serialization properties as in this case: TipToTipLayers.</summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        ' Pass to MyBase, just in case.
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        ' Any Class level values of 'Us' that hasn't previously been saved
        '   In this case, a collection of At Tip to Tip Layers and the Current Tip to Tip Layer.
        If Me.TipToTipLayerBackendList.Count > 0 Then

            ' Write the Start of the Collection
            Writer.WriteStartElement("TipToTipLayers")

            ' Save each Layer
            For Each oTipToTipLayer As ATipToTipLayerADP In Me.TipToTipLayerBackendList
                ' Write the Start of each layer
                Writer.WriteStartElement("TipToTipLayer")
                ' WriteRaw does not escape its input, so the layer's serialization has to be
                ' well-formed XML already.
                Writer.WriteRaw(oTipToTipLayer.GetSerialization(ForStandard, ForHashCode)) ' Save that Layer's "ADP".
                Writer.WriteEndElement()
            Next

            ' Write the End of the Collection
            Writer.WriteEndElement()

        End If

        ' Save the "AssignedTipToTip" if it's not nothing.
        If Me.CurrentTipToTipBackendLayer IsNot Nothing Then
            Writer.WriteStartElement("CurrentTipToTipLayerID")
            Writer.WriteAttributeString(SerializationAttributeValue, Me.CurrentTipToTipBackendLayer.ID.ToString)
            Writer.WriteEndElement()
        End If

    End Sub

    ''' <summary>Custom loading procedures for Tip to Tip layers</summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim sErrorString As String = ""

        Select Case SourceNode.Name
            Case "TipToTipLayers"
                For Each oTipToTipLayerNode As XmlNode In SourceNode.ChildNodes
                    If oTipToTipLayerNode.Name = "TipToTipLayer" Then
                        ' The layer's ADP is the first child node. A different ADP type throws
                        ' on DirectCast. Layers loaded here go straight into the list without
                        ' a duplicate check and without raising OnSubParametricAdded.
                        Dim oTipToTipLayer As ATipToTipLayerADP = DirectCast(AAdvacnedDrawingParametric.GetADPFromSerialization(oTipToTipLayerNode.FirstChild, CheckPKUpdate), ATipToTipLayerADP)
                        If oTipToTipLayer IsNot Nothing Then
                            oTipToTipLayer.DetailedADP = Me
                            TipToTipLayerBackendList.Add(oTipToTipLayer)
                        End If
                    End If
                Next
            Case "CurrentTipToTipLayerID"

                ' A malformed GUID throws here. An ID that matches no loaded layer leaves the
                ' current layer as it was.
                Dim oID As New Guid(FoundStandardValue)
                For Each oTipToTipLayer As ATipToTipLayerADP In TipToTipLayerBackendList
                    If oTipToTipLayer.ID = oID Then
                        CurrentTipToTipBackendLayer = oTipToTipLayer
                        Exit For
                    End If
                Next
            ' Unrecognised nodes go to the base, and its error text is passed back.
            Case Else
                sErrorString &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sErrorString
    End Function


#End Region

End Class
