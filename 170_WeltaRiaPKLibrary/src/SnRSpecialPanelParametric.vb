Imports System.Xml

''' <summary>
''' Stile-and-rail panel that hands its drawing and recalculation to an inner special
''' configuration. That configuration copies this panel's values before each recalculation.
''' </summary>
Public Class SnRSpecialPanelParametric : Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' Gets the type of panel that this object represents
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.SpecialConfigurationPanel
        End Get
    End Property

#Region "Construtors"
    ''' <summary>
    ''' Creates a new instance of this class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        DrawingSettings.LayerName = "Special Panel"
        CalculationSpecifications = New StileAndRailWoodPanelCalculationSpecifications(Me)
    End Sub

#End Region

#Region "Properties"

    Private oInsideSpecialConfiguration As SpecialConfigurationParametric = Nothing
    ''' <summary>
    ''' The inside special configuration
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InsideSpecialConfiguration() As SpecialConfigurationParametric
        Get
            Return oInsideSpecialConfiguration
        End Get
        Set(ByVal value As SpecialConfigurationParametric)
            oInsideSpecialConfiguration = value
            OnPropertyChanged("InsideSpecialConfiguration")
        End Set
    End Property

    ''' <summary>
    ''' This passes straight through to the inside configuration, so reading or setting it
    ''' throws while InsideSpecialConfiguration is Nothing.
    ''' </summary>
    Public Property CustomProperties() As Generic.Dictionary(Of String, Object)
        Get
            Return InsideSpecialConfiguration.CustomProperties
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, Object))
            InsideSpecialConfiguration.CustomProperties = value
            OnPropertyChanged("CustomProperties")
        End Set
    End Property

    Private oInsideSpecialConfigurationStandardType As SpecialConfigurationParametric.StandardSpecialTypes = SpecialConfigurationParametric.StandardSpecialTypes.Special
    Public Property StandardSpecialPanelType() As SpecialConfigurationParametric.StandardSpecialTypes
        Get
            Return oInsideSpecialConfigurationStandardType
        End Get
        Set(ByVal value As SpecialConfigurationParametric.StandardSpecialTypes)
            If value <> oInsideSpecialConfigurationStandardType Then oInsideSpecialConfiguration = Nothing
            oInsideSpecialConfigurationStandardType = value

            ' A configuration is created only when none exists. Changing the type to a different
            ' one clears the existing object first, so the matching class is built here.
            RegenerateInsideSpecialConfiguration()

            OnPropertyChanged("StandardSpecialPanelType")
        End Set
    End Property

    ''' <summary>
    ''' Creates the inside special configuration for the standard type if there is none yet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RegenerateInsideSpecialConfiguration()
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
                ' Special and any value not listed here get the plain base configuration.
                Case Else
                    InsideSpecialConfiguration = New SpecialConfigurationParametric
            End Select
        End If

        ' This runs even when the configuration already existed, so whichever configuration is
        ' present is re-attached to this panel.
        InsideSpecialConfiguration.ParentParametric = Me
    End Sub


#End Region

#Region "Methods"

#Region "Standard Drawing Methods"


    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRSpecialPanel
        End Get
    End Property

    ''' <summary>
    ''' Recalculates this parametric
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'call the parent method
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'recalc and then draw the panel
        If IsNothing(oInsideSpecialConfiguration) Then RegenerateInsideSpecialConfiguration()
        InsideSpecialConfiguration.CopyFromExisting(Me)
        ' CopyFromExisting(Me) runs first so the configuration recalculates from this panel's
        ' updated values.
        InsideSpecialConfiguration.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALComponents As New ArrayList

        ' Only the configuration's layers are returned; this panel adds no base outline of its
        ' own.
        If IsNothing(oInsideSpecialConfiguration) Then RegenerateInsideSpecialConfiguration()
        oALComponents.AddRange(InsideSpecialConfiguration.DrawMeLayers(oALLayers))
        Return oALComponents
    End Function

    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oComponentList As New ArrayList

        'copy myself first so all my values move around collectively
        Dim oThis As New SnRSpecialPanelParametric
        ' The breakout works on a clone, so translating it to the breakout position leaves
        ' this panel where it is.
        oThis.CopyFromExisting(Me)
        oThis.Translate(New PointD(oThis.StartX, oThis.StartY), New PointD(XLocation, YLocation))
        oComponentList.AddRange(oThis.DrawMeLayers(Nothing))
        ' The configuration's breakout starts one panel width plus 5 to the right. For
        ' example, Width 30 moves XLocation from 100 to 135.
        XLocation += oThis.Width + 5

        'look through all my parts and draw them fully
        If Not IsNothing(oThis.InsideSpecialConfiguration) Then
            oComponentList.AddRange(oThis.InsideSpecialConfiguration.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If
        ' This removes only this panel's own width-plus-5 offset. Anything the configuration's
        ' breakout added to XLocation stays with the caller.
        XLocation -= (oThis.Width + 5)

        Return oComponentList
    End Function

#End Region


#Region "Copy/Clone Methods"

    ''' <summary>
    ''' Copies an existing object in its entirety
    ''' </summary>
    ''' <param name="SourceObject">The object to copy</param>
    ''' <remarks></remarks>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As SnRSpecialPanelParametric)
        ' The cloned configuration goes straight into the field, so no change event fires and
        ' ParentParametric is not re-pointed here. A source without a configuration gives a copy
        ' without one.
        Me.CopyFromExisting(CType(SourceObject, AStileAndRailPanelParametric))

        'get the interior configuration and clone it
        Me.oInsideSpecialConfigurationStandardType = SourceObject.oInsideSpecialConfigurationStandardType
        If SourceObject.oInsideSpecialConfiguration IsNot Nothing Then
            Me.oInsideSpecialConfiguration = SourceObject.oInsideSpecialConfiguration.Clone
        Else
            Me.oInsideSpecialConfiguration = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Clones this object
    ''' </summary>
    ''' <returns>Returns a new clone of this object</returns>
    ''' <remarks></remarks>
    Public Function Clone() As SnRSpecialPanelParametric
        'create a clone of myself
        Dim oClone As New SnRSpecialPanelParametric
        oClone.CopyFromExisting(Me)
        Return oClone
    End Function
#End Region

#Region "Serialization Methods"

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        'remember the standard type
        Writer.WriteStartElement("InsideSpecialConfigurationStandardType")
        ' The type is saved as its integer value, so renumbering StandardSpecialTypes changes
        ' what existing files load as.
        Writer.WriteAttributeString("Value", CInt(oInsideSpecialConfigurationStandardType).ToString)
        Writer.WriteEndElement()

        'write out the inside special configuration
        If Not IsNothing(oInsideSpecialConfiguration) Then
            Writer.WriteStartElement("InsideSpecialConfiguration")
            ' WriteRaw inserts the nested serialization without escaping, so that text must
            ' already be well-formed XML.
            Writer.WriteRaw(oInsideSpecialConfiguration.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
    End Sub


    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sError As String = ""

        Select Case SourceNode.Name
            Case "InsideSpecialConfigurationStandardType"
                ' An empty value keeps the current type, and a non-numeric value makes
                ' Integer.Parse throw.
                If FoundStandardValue.Length > 0 Then
                    oInsideSpecialConfigurationStandardType = CType(Integer.Parse(FoundStandardValue), SpecialConfigurationParametric.StandardSpecialTypes)
                End If
            Case "InsideSpecialConfiguration"
                ' Setting the type creates the configuration through
                ' RegenerateInsideSpecialConfiguration. The type element must therefore be
                ' read before this one, or a plain Special configuration is built instead.
                If IsNothing(oInsideSpecialConfiguration) Then StandardSpecialPanelType = oInsideSpecialConfigurationStandardType
                ' The configuration's own XML is the first child of the wrapper element
                ' written on save.
                oInsideSpecialConfiguration.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case Else
                sError &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sError
    End Function

#End Region

#Region "Other Functions"

    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oList As New Generic.List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        If Not IsNothing(oInsideSpecialConfiguration) Then
            oList.Add(oInsideSpecialConfiguration)
            ' Recursive searches also include the configuration's own children.
            If SearchRecursively Then oList.AddRange(oInsideSpecialConfiguration.GetChildADPs(SearchRecursively))
        End If

        Return oList.ToArray
    End Function


#End Region

#End Region
End Class
