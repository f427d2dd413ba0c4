''' <summary>
''' Base Class Represents a section of a Stile and Rail Door
''' </summary>
Public MustInherit Class AStileAndRailPanelParametric : Inherits AContainerParametric

    ''' <summary>
    ''' Clone builds a concrete subclass from this value. NotSpecified and IntermediateStile
    ''' have no Clone case and make it throw.
    ''' </summary>
    Public Enum StileAndRailPanelTypes
        NotSpecified
        ConfigurationPanel
        GlassPanel
        WoodPanel
        SpecialConfigurationPanel
        IntermediateRail
        IntermediateStile
    End Enum

'  Private Attributes

    Private iRowIndex As Integer
    Private iColumnIndex As Integer
    Private bFixedSize As Boolean = False
    ''' <summary>
    ''' Both flags default to False, and serialization writes them only when they are True.
    ''' </summary>
    Private bFixedPosition As Boolean = False

'  Public Methods

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Public Constructor
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        Me.DrawingSettings.LayerName = "S&R Panel Type"
        Me.DrawingSettings.LayerDrawOrder = 100
        Me.DrawingSettings.SelectionOrder = 100
        ' Every panel starts with the standard specification. A subclass or caller may replace
        ' it through CalculationSpecifications.
        Me.CalculationSpecifications = New StandardStileAndRailPanelCalculationSpecification(Me)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Panel Type
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overridable ReadOnly Property StileAndRailPanelType() As StileAndRailPanelTypes
        Get
            ' Subclasses override this. Leaving it NotSpecified makes Clone throw.
            Return StileAndRailPanelTypes.NotSpecified
        End Get
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' This Property returns or sets whether this object should have a fixed 
    ''' size according to a resize event
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' --------------------------------------------------------------------
    Public Property FixedSize() As Boolean
        Get
            Return bFixedSize
        End Get
        Set(ByVal Value As Boolean)
            bFixedSize = Value
            OnPropertyChanged("FixedSize")
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or Sets whether or not this obejct should maintain a fixed position ratio
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' --------------------------------------------------------------------
    Public Property FixedPosition() As Boolean
        Get
            Return bFixedPosition
        End Get
        Set(ByVal Value As Boolean)
            ' The FixedPosition change is announced before FixedSize is forced on.
            bFixedPosition = Value
            OnPropertyChanged("FixedPosition")

            ' A fixed position implies a fixed size. Setting FixedPosition to False leaves
            ' FixedSize as it is.
            If bFixedPosition = True Then
                If Me.FixedSize = False Then
                    Me.FixedSize = True
                End If
            End If

        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Recalculate
    ''' </summary>
    ''' <param name="RecalculationSource">The object whose change resulted in the recalculation (Nothing for independently fixed parametrics)</param>
    ''' <param name="LastRecalculationSource">The immediate object to call this recalculation</param>
    ''' <param name="RecalculationDirection">Represents whether the recalculation is either moving up from the child to the parent or down from the parent to the child</param>
    ''' --------------------------------------------------------------------
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''  Copy From Existing
    ''' </summary>
    ''' <param name="SourceObject">Obejct to copy from</param>
    ''' -----------------------------------------------------------------------------
    Public Shadows Sub CopyFromExisting(ByVal SourceObject As AStileAndRailPanelParametric)

        MyBase.CopyFromExisting(SourceObject)

        ' Fields are copied directly, so no change notifications are raised and the
        ' FixedPosition rule is not reapplied.
        Me.iRowIndex = SourceObject.iRowIndex
        Me.iColumnIndex = SourceObject.iColumnIndex
        Me.bFixedSize = SourceObject.bFixedSize
        Me.bFixedPosition = SourceObject.bFixedPosition

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clones Object   Use this only when the type is unknown
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overloads Function Clone() As AStileAndRailPanelParametric

        ' Each case casts Me to the subclass its type value names, so a subclass reporting
        ' another type fails with an InvalidCastException.
        Dim oClone As AStileAndRailPanelParametric = Nothing

        Select Case Me.StileAndRailPanelType
            Case StileAndRailPanelTypes.ConfigurationPanel
                oClone = New SnRConfigurationPanelParametric
                CType(oClone, SnRConfigurationPanelParametric).CopyFromExisting(CType(Me, SnRConfigurationPanelParametric))
            Case StileAndRailPanelTypes.GlassPanel
                oClone = New SnRGlassPanelParametric
                CType(oClone, SnRGlassPanelParametric).CopyFromExisting(CType(Me, SnRGlassPanelParametric))
            Case StileAndRailPanelTypes.WoodPanel
                oClone = New SnRWoodPanelParametric
                CType(oClone, SnRWoodPanelParametric).CopyFromExisting(CType(Me, SnRWoodPanelParametric))
            Case StileAndRailPanelTypes.SpecialConfigurationPanel
                oClone = New SnRSpecialPanelParametric
                CType(oClone, SnRSpecialPanelParametric).CopyFromExisting(CType(Me, SnRSpecialPanelParametric))
            Case StileAndRailPanelTypes.IntermediateRail
                oClone = New SnRIntermediateRailParametric
                CType(oClone, SnRIntermediateRailParametric).CopyFromExisting(CType(Me, SnRIntermediateRailParametric))
            Case Else
                Throw New Exception("Cannot Clone Abstract Class ""AStileAndRailPanelParametric""")
        End Select

        Return oClone

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Calculation Specification
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overloads Property CalculationSpecifications() As AStileAndRailPanelCalculationSpecification
        Get
            ' This is a typed view of the base property. Setting it accepts only
            ' stile-and-rail specifications.
            Return MyBase.CalculationSpecifications
        End Get
        Set(ByVal value As AStileAndRailPanelCalculationSpecification)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' AppendCustomSerialization
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        '  Row Index
        If Me.iRowIndex Then
            Writer.WriteStartElement("RowIndex") 'open property element
            Writer.WriteAttributeString("Value", Me.iRowIndex.ToString)
            Writer.WriteEndElement() 'close property element
        End If

        '  Column Index
        If Me.iColumnIndex Then
            Writer.WriteStartElement("ColumnIndex") 'open property element
            Writer.WriteAttributeString("Value", Me.iColumnIndex.ToString)
            Writer.WriteEndElement() 'close property element
        End If

        '  Fixed Size
        If Me.bFixedSize Then
            Writer.WriteStartElement("FixedSize") 'open property element
            Writer.WriteAttributeString("Value", Me.bFixedSize.ToString)
            Writer.WriteEndElement() 'close property element
        End If

        '  Fixed Position
        If Me.bFixedPosition Then
            Writer.WriteStartElement("FixedPosition") 'open property element
            Writer.WriteAttributeString("Value", Me.bFixedPosition.ToString)
            Writer.WriteEndElement() 'close property element
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' LoadCustomSerialization
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim sReturn As String = ""

        Select Case SourceNode.Name
            Case "RowIndex"
                ' An empty value leaves the field unchanged. A non-numeric value makes
                ' Integer.Parse throw.
                If FoundStandardValue.Length > 0 Then Me.iRowIndex = Integer.Parse(FoundStandardValue)
            Case "ColumnIndex"
                If FoundStandardValue.Length > 0 Then Me.iColumnIndex = Integer.Parse(FoundStandardValue)
            Case "FixedSize"
                ' Boolean.Parse accepts the "True" and "False" text that ToString writes.
                If FoundStandardValue.Length > 0 Then Me.bFixedSize = Boolean.Parse(FoundStandardValue)
            Case "FixedPosition"
                ' The field is set directly, so loading FixedPosition does not force
                ' FixedSize.
                If FoundStandardValue.Length > 0 Then Me.bFixedPosition = Boolean.Parse(FoundStandardValue)
            Case Else
                sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sReturn

    End Function

End Class
