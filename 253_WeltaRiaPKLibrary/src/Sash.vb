' Models a sash as a parametric drawing object that owns one glass child, which is created on
' demand with an offset of 1 on each side. Recalculation flows both ways. A change coming from the
' glass first rebuilds the sash from the glass shape using the inverse offsets. After the base
' recalculation, the glass is reshaped from the sash using its offsets and recalculated as coming
' from the parent. The sizing-method permission checks walk up to the parent or down to the glass.
' They collect affected objects in a local list that reaches the caller's output only when the
' whole check succeeds. The glass is saved as nested serialization and re-parented to the sash on
' load.
Imports System.Xml
Imports WeltaRia.CommonLibrary.General.Helpers
Imports WeltaRia.CommonLibrary.SharedLibrary

Public MustInherit Class ASashParametric
    Inherits AEUEFParametric


#Region " Class Interface "

#Region " Properties "

    ''' <summary>
    ''' The single glass child. It stays Nothing until CreateChildADPs or deserialization assigns
    ''' it.
    ''' </summary>
    Private oGlass As AGlassParametric = Nothing

    Public Property Glass() As AGlassParametric
        Get
            Return Me.oGlass
        End Get
        Set(ByVal Value As AGlassParametric)
            ' Compares references, so assigning the same instance is silent, while a different
            ' instance with equal content still raises PropertyChanged.
            If Not Me.oGlass Is Value Then
                Me.oGlass = Value

                Me.OnPropertyChanged("Glass")
            End If

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Tags sub-units created from this object as sashes with the default name "Sash".
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Specify the correct Sub Unit Type and default name for this ADP
        Me.SubUnitCreationAttributes.SubUnitType = SubUnitTypes.Sash
        Me.SubUnitCreationAttributes.SubUnitName = "Sash"

    End Sub

    ''' <summary>
    ''' Base children are created first. The glass is created only when none exists, so a glass that
    ''' was deserialized or built earlier is kept.
    ''' </summary>
    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()

        If Me.Glass Is Nothing Then
            Me.Glass = New GenericGlassParametric
            ' The new glass starts with the sash's Shape; the next recalculation replaces it with
            ' the offset shape from GenerateOffsetShape.
            Me.Glass.Shape = Me.Shape
            Me.Glass.AssignedOffsetSettings = New OffsetSettings(1, 1, 1, 1)
            ' Notifies listeners only for a glass created here, not for one that already existed.
            Me.OnSubParametricAdded(Me, Me.Glass)
        End If

    End Sub

    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.Sash
        End Get
    End Property

    ''' <summary>
    ''' Returns the base children with the glass appended; when searching recursively it also
    ''' appends the glass's own descendants after the glass.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim ADPList As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        ADPList.Add(Me.Glass)

        If SearchRecursively Then

            ADPList.AddRange(Me.Glass.GetChildADPs(SearchRecursively))

        End If

        Return ADPList.ToArray

    End Function

#End Region

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)


        ' A FromChild pass means the glass drove the change, so the sash shape is regenerated from
        ' the glass using the inverse of the glass offsets. This happens before the base
        ' recalculation sees the shape.
        If RecalculationDirection = PKLibrary.RecalculationDirections.FromChild Then
            SimpleCopyFromExisting(Me.Glass.GenerateOffsetShape(Me.Glass.AssignedOffsetSettings.GenerateInverseOffsetSettings))
        End If

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)


        ' After the base recalculation, the glass is reshaped from the sash and recalculated. It
        ' is passed Me as the last source and FromParent as the direction.
        If Not Me.Glass Is Nothing Then
            Me.Glass.SimpleCopyFromExisting(Me.GenerateOffsetShape(Me.Glass.AssignedOffsetSettings))
            Me.Glass.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        ' Raised only after the glass has been updated, so listeners see both shapes in step.
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Me.SyncingEnabled Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim colDrawingArrayList As New System.Collections.ArrayList(MyBase.DrawMeLayers(oALLayers))

        ' Glass layers are appended after the sash's own, and only when child drawing is enabled.
        If Me.DrawChildrenParametrics Then
            If Not Me.Glass Is Nothing Then
                colDrawingArrayList.AddRange(Me.Glass.DrawMeLayers(oALLayers))
            End If
        End If

        Return colDrawingArrayList
    End Function

    ''' <summary>
    ''' Handles a request that climbs from the glass. When the sash has the measurement under a
    ''' different sizing method, Locked refuses, UserSpecified refuses unless changeIfUserSpecified
    ''' is set, and otherwise the sash adds itself and asks its parent. Requests from any other
    ''' child pass through unchanged.
    ''' </summary>
    Public Overrides Function AllowChildSizingMethodChange(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim myOutput As New List(Of AAdvacnedDrawingParametric)

        If Not MyBase.AllowChildSizingMethodChange(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, myOutput) Then
            Return False
        End If

        If Not lastSourceADP Is Me.Glass Then
            'no need... this cant be the source
        ElseIf Not IsMeasurementInfoAvailable(measurement) Then
            'that child param doesnt have that measurement so we dont care
        ElseIf Me.GetMeasurementSizingMethod(measurement) <> newSizingMethod Then
            Dim msmr As MeasurementSizingMethodReasons = Me.GetMeasurementSizingMethodReason(measurement)

            ' Flag test: any reason that includes Locked refuses, even when UserSpecified is also
            ' set and changeIfUserSpecified is True, because Locked is checked first.
            If msmr And MeasurementSizingMethodReasons.Locked Then

                Return False

            ElseIf Not changeIfUserSpecified AndAlso (msmr And MeasurementSizingMethodReasons.UserSpecified) Then

                'If not changeIfUserSpecified, then need to prevent change on user specified measurements

                Return False

            Else

                'otherwise, flow with the change checking
                If Not myOutput.Contains(Me) Then
                    myOutput.Add(Me)
                End If

                ' Passes Me as lastSourceADP so the parent sees the sash as the asking child; a
                ' sash with no parent accepts at this point.
                If Not Me.ParentADP Is Nothing AndAlso _
                   Not Me.ParentADP.AllowChildSizingMethodChange(sourceADP, Me, measurement, newSizingMethod, changeIfUserSpecified, myOutput) Then
                    Return False

                End If
            End If
        End If

        ' The local list is copied only on success, so a refusal anywhere leaves the caller's
        ' output untouched.
        output.AddRange(myOutput)

        Return True

    End Function

    ''' <summary>
    ''' Pushes a parent's change down to the glass. The glass is asked only when its current method
    ''' differs, but it is added to the output whenever it exists.
    ''' </summary>
    Public Overrides Function AllowParentChangeMySizingMethod(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim myOutput As New List(Of AAdvacnedDrawingParametric)

        If Not MyBase.AllowParentChangeMySizingMethod(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, myOutput) Then
            Return False
        End If

        If Not Me.Glass Is Nothing Then
            If Me.Glass.GetMeasurementSizingMethod(measurement) <> newSizingMethod Then
                If Not Me.Glass.AllowParentChangeMySizingMethod(sourceADP, Me, measurement, newSizingMethod, changeIfUserSpecified, myOutput) Then
                    Return False
                End If
            End If
            myOutput.Add(Me.Glass)
        End If

        output.AddRange(myOutput)

        Return True

    End Function

    ''' <summary>
    ''' The glass's own serialization is written raw inside a Glass element. With no glass nothing
    ''' is written, so a reload leaves Glass Nothing until CreateChildADPs creates one.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Dim myTest As GenericSashParametric = New GenericSashParametric()

        If Not Me.Glass Is Nothing Then
            Writer.WriteStartElement("Glass")
            Writer.WriteRaw(Me.Glass.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim oStandardAlerts As String = ""

        Select Case SourceNode.Name
            Case "Glass"
                ' The Glass element's first child holds the nested serialization, which is rebuilt
                ' and cast to AGlassParametric.
                Me.Glass = CType(AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate), AGlassParametric)
                ' Sets the back-reference so the glass's upward sizing checks reach this sash.
                Me.Glass.ParentADP = Me
            Case Else
                oStandardAlerts &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return oStandardAlerts

    End Function

End Class

<Serializable()> _
Public Class GenericSashParametric
    Inherits ASashParametric

    Public Sub New()


    End Sub

    ''' <summary>
    ''' Requires the base check and then a valid shape; the shape check is skipped when the base
    ''' check fails.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If MyBase.IsValidToRecalculate = False Then
            Return False
        End If

        If Me.IsShapeValidToRecalculate Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
