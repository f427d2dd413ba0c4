Imports WeltaRia.PKLibrary.Utility
Imports DorroTo.RenderControl.Primes

''' <summary>
''' This ADP detail generates a drawing that is an offsetted version of the main ADP.
''' </summary>
''' <remarks></remarks>
Public Class OffsettedDrawingDetail
  Inherits AADPDrawingDetail

#Region "Properties"


  ''' <summary>
  ''' Starts with a fresh OffsetSettings instance, so a new detail can draw and save without first
  ''' assigning offsets.
  ''' </summary>
  Private oOffsets As OffsetSettings = New OffsetSettings
  ''' <summary>
  ''' This represents how to offset things
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Offsets() As OffsetSettings
    Get
      Return oOffsets
    End Get
    Set(ByVal value As OffsetSettings)
      If oOffsets IsNot value Then
        oOffsets = value
        OnPropertyChanged("Offsets")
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
  ''' Initializes with new offsetting settings.
  ''' </summary>
  ''' <param name="NewOffset"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal NewOffset As OffsetSettings)
    Me.New()
    Offsets = NewOffset
  End Sub

#Region "Methods"
  ''' This will draw the detail.
  ''' <summary>
  ''' This will draw the detail.
  ''' </summary>
  ''' <param name="TargetADP"></param>
  ''' <remarks></remarks>
  Public Overrides Function DrawMe(ByVal TargetADP As PKLibrary.AAdvacnedDrawingParametric) As System.Collections.ArrayList
    Dim aOutputList As New ArrayList(MyBase.DrawMe(TargetADP))
    'Create the offset general shape.
    Dim oNewGS As New GeneralShapeParametric
    ' The generated offset shape is copied into a new GeneralShapeParametric before it is
    ' styled. TargetADP must not be Nothing here because it is dereferenced.
    oNewGS.SimpleCopyFromExisting(TargetADP.GenerateOffsetShape(Offsets))
    If oNewGS IsNot Nothing Then
      'Assign the copied settings to the generated shape.
      oNewGS.DrawingSettings.CopyFromExisting(DrawingSettings)
      aOutputList.AddRange(oNewGS.DrawMeLayers( _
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
    ' When Offsets is set to Nothing, no Offsets element is written.
    If Offsets IsNot Nothing Then
      Writer.WriteStartElement("Offsets")
      Writer.WriteRaw(Offsets.GetSerialization(ForStandard, ForHashCode))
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
      Case "Offsets"
        ' Creates a new instance before loading so values from an earlier load or the
        ' constructor do not carry over into the loaded settings.
        Offsets = New OffsetSettings
        sWarnings &= Offsets.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
      Case Else
        ' Node names this class does not own go to the base class.
        sWarnings &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select
    Return sWarnings
  End Function

#End Region

End Class
