''' <summary>
''' Defines a simple panel of any standard head, bottom, or special shape that can be cut out of a rail.
''' </summary>
''' <remarks></remarks>
Public Class SnRSpecialPanelParametric
  Inherits AStileAndRailPanelParametric

  ''' <summary>
  ''' Gets or sets the panel type of this panel
  ''' </summary>
  ''' <value>The panel type.</value>
  ''' <returns>The panel type of this panel</returns>
  ''' <remarks></remarks>
  Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
    Get
      ' This type always reports SpecialConfigurationPanel, whatever inside configuration is
      ' attached.
      Return StileAndRailPanelTypes.SpecialConfigurationPanel
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets a custom special configuration that is "inside" of this panel (for a 2-layered panel
  ''' </summary>
  ''' <value>The inside special configuration.</value>
  ''' <returns>A custom special configuration that is "inside" of this panel (for a 2-layered panel,
  ''' otherwise this property is not used)</returns>
  ''' <remarks></remarks>
  Public Property InsideSpecialConfiguration() As SpecialConfigurationParametric
    Get
      Return oInsideSpecialConfiguration
    End Get
    Set(ByVal value As SpecialConfigurationParametric)
      ' The value is stored as given; ParentParametric is set only when
      ' RegenerateInsideSpecialConfiguration runs.
      oInsideSpecialConfiguration = value
      OnPropertyChanged("InsideSpecialConfiguration")
    End Set
  End Property
  Private oInsideSpecialConfiguration As SpecialConfigurationParametric = Nothing

  ''' <summary>
  ''' Gets or sets the custom properties (if any) supported for this object
  ''' </summary>
  ''' <value>The custom properties.</value>
  ''' <returns>The custom properties (if any) supported for this object</returns>
  ''' <remarks>Inside Special Configuration Custom Properties</remarks>
  Public Property CustomProperties() As System.Collections.Generic.Dictionary(Of String, Object)
    Get
      ' InsideSpecialConfiguration must be set before this property is read or written, because
      ' both accessors go straight through to it.
      Return InsideSpecialConfiguration.CustomProperties
    End Get
    Set(ByVal value As System.Collections.Generic.Dictionary(Of String, Object))
      InsideSpecialConfiguration.CustomProperties = value
      OnPropertyChanged("CustomProperties")
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the type of standard special panel type
  ''' </summary>
  ''' <value>The type of the inside special configuration standard.</value>
  ''' <returns>The type of standard special panel type.</returns>
  ''' <remarks>If set to Special, InsideSpecialConfiguration is used, otherwise it is automatically generated based on the
  '''  standarrd settings</remarks>
  Public Property StandardSpecialPanelType() As SpecialConfigurationParametric.StandardSpecialTypes
    Get
      Return oInsideSpecialConfigurationStandardType
    End Get
    Set(ByVal value As SpecialConfigurationParametric.StandardSpecialTypes)
      ' Store the new type before regenerating so that the Select Case below reads the new
      ' value.
      If value <> oInsideSpecialConfigurationStandardType Then oInsideSpecialConfiguration = Nothing
      oInsideSpecialConfigurationStandardType = value
      RegenerateInsideSpecialConfiguration()
      OnPropertyChanged("StandardSpecialPanelType")
    End Set
  End Property
  Private oInsideSpecialConfigurationStandardType As SpecialConfigurationParametric.StandardSpecialTypes = SpecialConfigurationParametric.StandardSpecialTypes.Special

  ''' <summary>
  ''' Regenerates the inside special configuration based on our standard type.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub RegenerateInsideSpecialConfiguration()
    ' A new configuration is built only when none exists yet. Changing StandardSpecialPanelType
    ' to a different type clears the existing object first, so the matching class is built here.
    If IsNothing(InsideSpecialConfiguration) Then
      Select Case StandardSpecialPanelType
        Case SpecialConfigurationParametric.StandardSpecialTypes.CrossBuck
          InsideSpecialConfiguration = New CrossBuckConfigurationParametric
        Case SpecialConfigurationParametric.StandardSpecialTypes.CircleInsert
          InsideSpecialConfiguration = New CircleInsertConfigurationParametric
        Case SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTop
          InsideSpecialConfiguration = New ThreeBottomTwoTopConfigurationParametric
        Case SpecialConfigurationParametric.StandardSpecialTypes.ClippedCorners
          InsideSpecialConfiguration = New ClippedCornersConfigurationParametric
        Case Else
          'Special
          InsideSpecialConfiguration = New SpecialConfigurationParametric
      End Select
      ' The new configuration copies this panel's geometry so it starts out the same size and
      ' position as the panel.
      InsideSpecialConfiguration.SimpleCopyFromExisting(Me, True)
    End If
    ' This runs on every call, so an existing configuration is also re-pointed at this panel.
    InsideSpecialConfiguration.ParentParametric = Me
  End Sub

  ''' <summary>
  ''' Returns the actual parametric type of this parametric
  ''' </summary>
  ''' <value></value>
  ''' <returns>AdvancedDrawingParametricTypes enumerated type</returns>
  ''' <remarks></remarks>
  Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
    Get
      Return AdvancedDrawingParametricTypes.SnRSpecialPanel
    End Get
  End Property

  ''' <summary>
  ''' Constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    MyBase.New()
    ' The breakout and drawing layers of every special panel use this fixed layer name.
    DrawingSettings.LayerName = "Special Panel"
    CalculationSpecifications = New StileAndRailWoodPanelCalculationSpecifications(Me)
  End Sub

  ''' <summary>
  ''' Recalculates this door system
  ''' </summary>
  ''' <param name="RecalculationSource">Original parametric that originated the recalculation</param>
  ''' <param name="LastRecalculationSource">Object where the last recalculation call came from</param>
  ''' <param name="RecalculationDirection">Direction of the recalculation</param>
  ''' <remarks></remarks>
  Public Overrides Sub Recalculate(ByVal RecalculationSource As WeltaRia.PKLibrary.AAdvacnedDrawingParametric, ByVal LastRecalculationSource As WeltaRia.PKLibrary.AAdvacnedDrawingParametric, ByVal RecalculationDirection As WeltaRia.PKLibrary.RecalculationDirections)
    ' The base recalculation runs first, so the inside configuration copies this panel's final
    ' geometry and not the previous one.
    MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    If IsNothing(oInsideSpecialConfiguration) Then RegenerateInsideSpecialConfiguration()
    InsideSpecialConfiguration.SimpleCopyFromExisting(Me, True)
    InsideSpecialConfiguration.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
  End Sub

  ''' <summary>
  ''' Re-draw command called when recalculating
  ''' </summary>
  ''' <param name="oALLayers">Empty layer array</param>
  ''' <returns>New layer array</returns>
  ''' <remarks>Code is implemented in the child class</remarks>
  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
    Dim olist As New System.Collections.ArrayList
    ' Only the inside configuration's layers are returned. The panel itself adds no primitives
    ' here.
    If IsNothing(oInsideSpecialConfiguration) Then RegenerateInsideSpecialConfiguration()
    olist.AddRange(InsideSpecialConfiguration.DrawMeLayers(oALLayers))
    Return olist
  End Function

  ''' <summary>
  ''' Re-draws the parent component breakout layer
  ''' </summary>
  ''' <param name="XLocation">X location to draw</param>
  ''' <param name="YLocation">Y Location to draw</param>
  ''' <param name="DrawReporting">If True, reporting will be drawn</param>
  ''' <param name="ReportingSettings">The settings by which to draw the reporting</param>
  ''' <returns>Array of layer drawing primitives</returns>
  ''' <remarks></remarks>
  Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
    Dim lstlayers = New System.Collections.ArrayList
    ' Drawing uses a copy, so the translation and the cleared adorners never touch the panel on
    ' the door.
    Dim subPanel As New SnRSpecialPanelParametric
    subPanel.CopyFromExisting(Me)
    subPanel.Adorners.Clear()
    subPanel.Translate(New PointD(subPanel.StartX, subPanel.StartY), New PointD(XLocation, YLocation))
    lstlayers.AddRange(subPanel.DrawMeLayers(Nothing))
    ' The inside configuration is drawn to the right of the copy with a 5 unit gap. For example,
    ' Width 20 at X 100 puts it at X 125.
    XLocation += subPanel.Width + 5

    If subPanel.InsideSpecialConfiguration IsNot Nothing Then
      lstlayers.AddRange(subPanel.InsideSpecialConfiguration.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
    End If

    ' Subtracting the same amount undoes only this method's shift. Any change the inside
    ' breakout makes to XLocation through ByRef is kept.
    XLocation -= subPanel.Width + 5
    Return lstlayers
  End Function

  ''' <summary>
  ''' Required method for making a copy of this advanced drawing parametric panel from an existing source (deep cloning in the properties list)
  ''' </summary>
  ''' <param name="SourceObject">Required object that is being cloned.</param>
  ''' <remarks>All properties from the derived parametric classes being cloned must be explicitely implemented in the
  ''' CustomCopyFromExisting block.</remarks>
  Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
    MyBase.CopyFromExisting(SourceObject)
    Dim SourceParametric As SnRSpecialPanelParametric = TryCast(SourceObject, SnRSpecialPanelParametric)
    If SourceParametric IsNot Nothing Then
      ' The inside configuration is deep-cloned, so the copy can be moved or recalculated
      ' without affecting the source. A source without a configuration gives a copy without one.
      oInsideSpecialConfigurationStandardType = SourceParametric.oInsideSpecialConfigurationStandardType
      If SourceParametric.oInsideSpecialConfiguration IsNot Nothing Then
        oInsideSpecialConfiguration = DirectCast(SourceParametric.oInsideSpecialConfiguration.Clone, SpecialConfigurationParametric)
      Else
        oInsideSpecialConfiguration = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' CreateInstance method used for cloning.
  ''' </summary>
  ''' <returns>New instance of this class</returns>
  ''' <remarks></remarks>
  Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
    ' Cloning needs a new instance of this exact class so that CopyFromExisting's TryCast
    ' succeeds.
    Return New SnRSpecialPanelParametric
  End Function

  ''' <summary>
  ''' Overridden method to provide additional serialize functionality to the AttributeList
  ''' collection entry.
  ''' </summary>
  ''' <param name="Writer">XmlWriter instance to write the nodes to.</param>
  ''' <param name="ForStandard">True if we are requesting to serialize the standard attributes.</param>
  ''' <param name="ForHashCode">True if we are creating the hashcode string</param>
  ''' <remarks></remarks>
  Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
    MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

    'Standard Configuration Type (if any)
    Writer.WriteStartElement("InsideSpecialConfigurationStandardType")
    ' The standard type is always written, and written before the configuration. On load,
    ' RegenerateInsideSpecialConfiguration then picks the right class before the configuration's
    ' own settings are read.
    Writer.WriteAttributeString(SerializationAttributeValue, CInt(oInsideSpecialConfigurationStandardType).ToString)
    Writer.WriteEndElement()

    'Custom InsideSpecialConfiguration Parametric Settings
    If Not IsNothing(oInsideSpecialConfiguration) Then
      ' The element is left out when there is no configuration, and loading then skips the
      ' "InsideSpecialConfiguration" case.
      Writer.WriteStartElement("InsideSpecialConfiguration")
      Writer.WriteRaw(oInsideSpecialConfiguration.GetSerialization(ForStandard, ForHashCode))
      Writer.WriteEndElement()
    End If
  End Sub

  ''' <summary>
  ''' Overridden method to provide custom parse capabilities and extend the standard parsing capabilities
  ''' from the base AAdvancedDrawingParametric class
  ''' </summary>
  ''' <param name="SourceNode">AttributeCollection node that may or may not be handled in this implementation</param>
  ''' <param name="FoundStandardValue">Text value of the attribute's selected standard line</param>
  ''' <param name="CheckPKUpdate">Flag which determines if certain PK upgrade settings are checked for value update. The default is True.</param>
  ''' <returns>The string identifier of a recognized node attribute.  If the returned string is empty or nothing,
  ''' the attribute is not recognized.</returns>
  ''' <remarks></remarks>
  Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
    Dim LoadResult As String = ""
    Select Case SourceNode.Name
      Case "InsideSpecialConfigurationStandardType"
        If FoundStandardValue.Length > 0 Then
          ' An empty value keeps the default type, Special.
          oInsideSpecialConfigurationStandardType = CType(Int32.Parse(FoundStandardValue), SpecialConfigurationParametric.StandardSpecialTypes)
        End If
      Case "InsideSpecialConfiguration"
        If IsNothing(oInsideSpecialConfiguration) Then
          ' If no configuration exists yet, one is created from the standard type read earlier,
          ' so the saved settings are loaded into the matching class.
          RegenerateInsideSpecialConfiguration()
        End If
        oInsideSpecialConfiguration.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
      Case Else
        LoadResult &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select
    Return LoadResult
  End Function

  Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
    Dim olst As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
    If Not IsNothing(oInsideSpecialConfiguration) Then
      olst.Add(oInsideSpecialConfiguration)
      ' The inside configuration counts as a child. Its own children are added only for a
      ' recursive search.
      If SearchRecursively Then olst.AddRange(oInsideSpecialConfiguration.GetChildADPs(SearchRecursively))
    End If
    Return olst.ToArray
  End Function

End Class
