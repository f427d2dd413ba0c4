Imports WeltaRia.PKLibrary.Utility
Imports DorroTo.RenderControl.Primes

''' <summary>
''' This will draw the source ADP as a drawing detail.
''' </summary>
''' <remarks></remarks>
Public Class ADPDrawingDetail
  Inherits AADPDrawingDetail

#Region "Properties"

  ''' <summary>
  ''' Starts as Nothing, so a detail built with the parameterless constructor draws only the base
  ''' output until an ADP is assigned.
  ''' </summary>
  Private oADP As AAdvacnedDrawingParametric = Nothing
  ''' <summary>
  ''' This represents the ADP to show in the detailing.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ADP() As AAdvacnedDrawingParametric
    Get
      Return oADP
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      ' Compares references, so assigning the same instance again raises no change notification.
      If oADP IsNot value Then
        oADP = value
        OnPropertyChanged("ADP")
      End If
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Base Constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()

  End Sub

  ''' <summary>
  ''' This constructor assigns the ADP to show in the detailing.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New(ByVal NewADP As AAdvacnedDrawingParametric)
    Me.New()
    ADP = NewADP
  End Sub

#Region "Methods"
  ''' This will draw the detail.
  ''' <summary>
  ''' This will draw the detail.
  ''' </summary>
  ''' <param name="TargetADP"></param>
  ''' <remarks></remarks>
  Public Overrides Function DrawMe(ByVal TargetADP As PKLibrary.AAdvacnedDrawingParametric) As System.Collections.ArrayList
    ' The base detail output comes first, so the ADP's layers are drawn on top of it. The shown
    ' ADP is drawn as is; TargetADP is only passed to the base.
    Dim aOutputList As New ArrayList(MyBase.DrawMe(TargetADP))
    If ADP IsNot Nothing Then
      'Add the layers of the ADP to the output
      aOutputList.AddRange(ADP.DrawMeLayers( _
                                           Nothing))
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
    If ADP IsNot Nothing Then
      Writer.WriteStartElement("ADP")
      ' WriteRaw does not escape its input, so GetSerialization must return well-formed XML. It
      ' is nested inside the ADP element.
      Writer.WriteRaw(ADP.GetSerialization(ForStandard, ForHashCode))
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
      Case "ADP"
        ' Mirrors the write side: the ADP element's first child holds the nested serialization.
        ADP = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
      Case Else
        ' Any other node name goes to the base class so its own settings still load.
        sWarnings &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select
    Return sWarnings
  End Function

#End Region

End Class
