Imports WeltaRia.PKLibrary.Utility
Imports DorroTo.RenderControl.Primes

''' <summary>
''' This represents how to pair off the components.  A component is selected and paired with another based on the various options.
''' </summary>
''' <remarks></remarks>
Public Class ComponentPairingDetailOptions

#Region "Properties"

  ''' <summary>
  ''' Starts empty. IndexOf then returns -1 for every location, no component outranks its
  ''' neighbours, and no pairing lines are drawn until the order is filled in.
  ''' </summary>
  Private oLocationSplittingOrder As New List(Of ComponentLocations)
  ''' <summary>
  ''' This represents a ranking of the faces.  This means that any face referred to with a higher index.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property LocationSplittingOrder() As List(Of ComponentLocations)
    Get
      Return oLocationSplittingOrder
    End Get
  End Property

  Private oPairingMethod As ComponentPairingDetailPairingMethods = ComponentPairingDetailPairingMethods.Standard
  ''' <summary>
  ''' This represents how the components will be paired.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PairingMethod() As ComponentPairingDetailPairingMethods
    Get
      Return oPairingMethod
    End Get
    Set(ByVal value As ComponentPairingDetailPairingMethods)
      ' Raises no change notification, unlike the detail's own properties.
      If oPairingMethod <> value Then
        oPairingMethod = value
      End If
    End Set
  End Property
#End Region

End Class

''' <summary>
''' This represents how to pair off the components.  A component is selected and paired with another based on the various options.
''' </summary>
''' <remarks></remarks>
Public Class ComponentPairingDetail
  Inherits AADPDrawingDetail

#Region "Properties"

  Private oPairedADP As AAdvacnedDrawingParametric = Nothing
  ''' <summary>
  ''' Represents the ADP to pair this with.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PairedADP() As AAdvacnedDrawingParametric
    Get
      Return oPairedADP
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      If oPairedADP IsNot value Then
        oPairedADP = value
        OnPropertyChanged("PairedADP")
      End If
    End Set
  End Property

  Private oPairedADPID As Guid = Guid.Empty
  ''' <summary>
  ''' This represents the ID associated to the PairedADP.  If the name is changed or removed, this value will remain the same.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PairedADPID() As Guid
    Get
      ' While a PairedADP is assigned, its live ID wins over the stored one. The stored ID only
      ' matters between loading and RegisterReferences.
      If IsNothing(PairedADP) Then
        Return oPairedADPID
      Else
        Return PairedADP.ID
      End If
    End Get
    Protected Set(ByVal value As Guid)
      If oPairedADPID <> value Then
        oPairedADPID = value
        OnPropertyChanged("PairedADPID")
      End If
    End Set
  End Property

  Private oPairingOption As ComponentPairingDetailOptions = New ComponentPairingDetailOptions
  ''' <summary>
  ''' This represents the options to pair off the components.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PairingOptions() As ComponentPairingDetailOptions
    Get
      Return oPairingOption
    End Get
    Set(ByVal value As ComponentPairingDetailOptions)
      If oPairingOption IsNot value Then
        oPairingOption = value
        OnPropertyChanged("PairingOptions")
      End If
    End Set
  End Property
#End Region

  ''' <summary>
  ''' Base Constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' This generates the detailing for the paried ADP.
  ''' </summary>
  ''' <param name="NewPairedADP"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal NewPairedADP As AAdvacnedDrawingParametric)
    Me.New()
    PairedADP = NewPairedADP
  End Sub

#Region "Methods"

  ''' <summary>
  ''' This will find the paired ADP necessary to draw this.
  ''' </summary>
  ''' <param name="Settings"></param>
  ''' <remarks></remarks>
  Public Overrides Sub RegisterReferences(ByVal Settings As PKLibrary.ADPRegisterReferencesSettings)
    MyBase.RegisterReferences(Settings)
    'Loop through the ADPs if they are the ID in question, assign that ADP.
    If PairedADP Is Nothing AndAlso Me.PairedADPID <> Guid.Empty Then
      For Each oADP As AAdvacnedDrawingParametric In Settings.ADPs
        If oADP.ID = Me.PairedADPID Then
          PairedADP = oADP
          Exit For
        End If
      Next
    End If
  End Sub

  ''' This will draw the detail.
  ''' <summary>
  ''' This will draw the detail.
  ''' </summary>
  ''' <param name="TargetADP"></param>
  ''' <remarks></remarks>
  Public Overrides Function DrawMe(ByVal TargetADP As PKLibrary.AAdvacnedDrawingParametric) As System.Collections.ArrayList
    Dim aOutputList As New ArrayList(MyBase.DrawMe(TargetADP))
    'Make sure the paired ADP has been assigned.
    If PairedADP IsNot Nothing Then
      Dim oVectorComponentList As New List(Of IComponent)
      ' Only the Standard method produces lines. Any other value leaves the list empty and adds
      ' nothing to the output.
      Select Case PairingOptions.PairingMethod
        Case ComponentPairingDetailPairingMethods.Standard
          For iCurrentComponent As Integer = 0 To PairedADP.Components.Count - 1
            Dim oCurrentComponent As IComponent = PairedADP.Components(iCurrentComponent)
            Dim oNextComponent As IComponent = Nothing
            Dim oPreviousComponent As IComponent = Nothing
            Dim iCurrentComponentIndex As Integer = -1
            Dim iPreviousComponentIndex As Integer = -1
            Dim iNextComponentIndex As Integer = -1
            'Figure out the connected components.
            If iCurrentComponent = 0 Then
              oPreviousComponent = PairedADP.Components(PairedADP.Components.Count - 1)
            Else
              oPreviousComponent = PairedADP.Components(iCurrentComponent - 1)
            End If
            If iCurrentComponent = PairedADP.Components.Count - 1 Then
              oNextComponent = PairedADP.Components(0)
            Else
              oNextComponent = PairedADP.Components(iCurrentComponent + 1)
            End If
            'Figure out the orders.
            iCurrentComponentIndex = PairingOptions.LocationSplittingOrder.IndexOf(oCurrentComponent.ComponentLocation)
            iPreviousComponentIndex = PairingOptions.LocationSplittingOrder.IndexOf(oPreviousComponent.ComponentLocation)
            iNextComponentIndex = PairingOptions.LocationSplittingOrder.IndexOf(oNextComponent.ComponentLocation)
            'Figure out the pairing
            If iCurrentComponentIndex > iPreviousComponentIndex Then
              'Draw it out along the previous component.
              Select Case oCurrentComponent.ComponentType
                Case ComponentTypes.Line
                  Dim oComponent As LineComponent = oCurrentComponent
                  'Make a LineComponent in the same direction as the component vector
                  Dim oVector As New VectorComponent
                  ' End point to start point, so the extension runs backward past the start
                  ' point. For a line from (0,0) to (10,0), the probe runs from (0,0) to
                  ' (-5000,0).
                  oVector.GenerateFromStartPointEndPoint(oComponent.EndPoint, oComponent.StartPoint)
                  ' Fixed reach: a target edge farther than 5000 units from the start point is
                  ' not found.
                  oVector.Magnitude = 5000
                  'Make a LineComponent from the current start point to the direction of the vector.
                  Dim oRadiusLine As New LineComponent
                  oRadiusLine.StartPoint = oComponent.StartPoint
                  oRadiusLine.EndPoint = oVector.GetDestinationPoint(oComponent.StartPoint)
                  'See where the radius line intersects the other ADP.
                  Dim aIntersectionPoints As List(Of PointD) = oRadiusLine.GetIntersectionPoints(TargetADP.Components.ToArray)
                  Dim oIntersectPoint As PointD = PointD.Empty
                  'This only makes sense if the intersection point is 1 to avoid complexity.
                  If aIntersectionPoints.Count <= 1 AndAlso aIntersectionPoints.Count > 0 Then
                    oIntersectPoint = aIntersectionPoints(0)
                  End If
                  'If a point was found, draw a line from the component start to the intersection.
                  If oIntersectPoint <> PointD.Empty Then
                    oVectorComponentList.Add(New LineComponent(oComponent.StartPoint, oIntersectPoint, False))
                  End If
              End Select
            End If
            If iCurrentComponentIndex > iNextComponentIndex Then
              'Draw it out along the next component.
              Select Case oCurrentComponent.ComponentType
                Case ComponentTypes.Line
                  Dim oComponent As LineComponent = oCurrentComponent
                  'Make a LineComponent in the same direction as the component vector
                  Dim oVector As New VectorComponent
                  ' Start point to end point, so the extension runs forward past the end point.
                  ' For the line from (0,0) to (10,0), the probe runs from (10,0) to (5010,0).
                  oVector.GenerateFromStartPointEndPoint(oComponent.StartPoint, oComponent.EndPoint)
                  oVector.Magnitude = 5000
                  'Make a LineComponent from the current end point to the direction of the vector.
                  Dim oRadiusLine As New LineComponent
                  oRadiusLine.StartPoint = oComponent.EndPoint
                  oRadiusLine.EndPoint = oVector.GetDestinationPoint(oComponent.EndPoint)
                  'See where the radius line intersects the other ADP.
                  Dim aIntersectionPoints As List(Of PointD) = oRadiusLine.GetIntersectionPoints(TargetADP.Components.ToArray)
                  Dim oIntersectPoint As PointD = PointD.Empty
                  'This only makes sense if the intersection point is 1 to avoid complexity.
                  If aIntersectionPoints.Count <= 1 AndAlso aIntersectionPoints.Count > 0 Then
                    oIntersectPoint = aIntersectionPoints(0)
                  End If
                  'If a point was found, draw a line from the component end to the intersection.
                  If oIntersectPoint <> PointD.Empty Then
                    oVectorComponentList.Add(New LineComponent(oComponent.EndPoint, oIntersectPoint, False))
                  End If
              End Select
            End If
          Next
      End Select
      'Draw the lines.
      'Generate a general shape out of the listing of vectors.
      If oVectorComponentList.Count > 0 Then
        Dim oGS As New GeneralShapeParametric
        oGS.Components.AddRange(oVectorComponentList)
        ' The extensions use this detail's drawing settings, not the paired ADP's.
        oGS.DrawingSettings.CopyFromExisting(DrawingSettings)
        oGS.CloseShape = False
        aOutputList.AddRange(oGS.DrawMeLayers( _
                                             Nothing))
      End If
    End If
    Return aOutputList
  End Function

  ''' <summary>
  ''' Appends the custom serialization logic nessessary to keep track of all aspects of an ADP.
  ''' </summary>
  ''' <param name="Writer"></param>
  ''' <param name="ForStandard">If true, this ADP will be serialized and then compared against
  ''' the standard version of itself to see if it should be saved as a standard.  The 
  ''' standard serialized version is the serialized version when all custom properties are empty.
  ''' EG. If all custom components are empty, then it is a standard version.</param>
  ''' <remarks></remarks>
  Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
    MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
    'Save the PairedADP ID in an ID format.
    If PairedADP IsNot Nothing OrElse Me.PairedADPID <> Guid.Empty Then
      Writer.WriteStartElement("PairedADPID")
      Writer.WriteAttributeString("Value", Me.PairedADPID.ToString)
      Writer.WriteEndElement()
    End If
    If PairingOptions IsNot Nothing Then
      Writer.WriteStartElement("PairingOptions")
      ' Enum values are saved as integers, so renumbering ComponentPairingDetailPairingMethods
      ' or ComponentLocations changes the meaning of saved files.
      Writer.WriteAttributeString("PairingMethod", CInt(PairingOptions.PairingMethod).ToString)
      'Save the location splitting order
      Writer.WriteStartElement("LocationSplittingOrder")
      ' List order is saved as written because it is the ranking used by DrawMe.
      For Each oCurrentLocation As ComponentLocations In PairingOptions.LocationSplittingOrder
        Writer.WriteStartElement("Location")
        Writer.WriteAttributeString("Value", CInt(oCurrentLocation).ToString)
        Writer.WriteEndElement()
      Next
      Writer.WriteEndElement()
      Writer.WriteEndElement()
    End If
  End Sub

  ''' <summary>
  ''' Takes the serialization value from the XML and loads it into this object
  ''' </summary>
  ''' <param name="SourceNode">The starting node for this section</param>
  ''' <returns>This will report a warning message if it encounters one.  If multiple messages are returned,
  ''' they will be newline terminated.</returns>
  ''' <remarks></remarks>
  Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
    Dim sWarnings As String = ""
    'Check the allowed nodes
    Select Case SourceNode.Name
      Case "PairedADPID"
        ' Only the ID is restored here. The Guid constructor throws when FoundStandardValue is
        ' not a valid GUID string.
        Me.PairedADPID = New Guid(FoundStandardValue)
      Case "PairingOptions"
        PairingOptions = New ComponentPairingDetailOptions
        'Loop through the section's attributes.
        For Each oChildAttribute As System.Xml.XmlAttribute In SourceNode.Attributes
          'Check for an attribute with a corresponding name.
          Select Case oChildAttribute.Name
            Case "PairingMethod"
              ' CInt throws on a non-numeric value. CType does not check that the number is a
              ' defined enum member.
              PairingOptions.PairingMethod = CType(CInt(oChildAttribute.Value), ComponentPairingDetailPairingMethods)
          End Select
          For Each oChildNode As System.Xml.XmlNode In SourceNode.ChildNodes
            'Check for a child node with a corresponding name.
            Select Case oChildNode.Name
              Case "LocationSplittingOrder"
                ' Cleared first so the order contains only the locations from the file, in file
                ' order.
                PairingOptions.LocationSplittingOrder.Clear()
                'Loop through any location nodes.
                For Each oLocationNode As System.Xml.XmlNode In oChildNode.ChildNodes
                  Dim oValueAttribute As System.Xml.XmlAttribute = oLocationNode.Attributes("Value")
                  ' Location nodes without a Value attribute are skipped, not loaded as a
                  ' default.
                  If oValueAttribute IsNot Nothing Then
                    PairingOptions.LocationSplittingOrder.Add(CType(CInt(oValueAttribute.Value), ComponentLocations))
                  End If
                Next
            End Select
          Next
        Next
      Case Else
        sWarnings &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select
    Return sWarnings
  End Function

#End Region

End Class
