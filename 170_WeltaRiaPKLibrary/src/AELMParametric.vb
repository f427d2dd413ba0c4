' Defines the abstract base for ELM parametric elements: each element carries a length, thickness,
' rotation angle, three reference lines and two lists of elements connected at its start and at
' its end. GetBaseStartingItems and GetBaseEndingItems walk those lists to reach the outermost
' connected elements. SwapStartingEndingItems reverses an element's direction in place. The copy
' constructor runs the default constructor and then CopyFromExisting, which rebuilds both item
' lists by dispatching on each child's ELMType. DrawDimensionReports adds a dimension line along
' LengthReferenceLine, shifted sideways by an amount derived from the rotation angle.
Imports System.ComponentModel

Public MustInherit Class AELMParametric
  Inherits AAdvacnedDrawingParametric
  Implements IELMParametric

#Region "Constructors"
  ''' <summary>
  ''' AutoCalculateShape and CloseShape both start False for every ELM element.
  ''' </summary>
  Public Sub New()
    Me.AutoCalculateShape = False
    Me.CloseShape = False
  End Sub

  ''' <summary>
  ''' Copy constructor: runs the default constructor, sets the two flags again, then copies state
  ''' from the source, including new typed copies of its starting and ending items.
  ''' </summary>
  Public Sub New(ByVal SourceELMParametric As AELMParametric)
    MyClass.New()
    Me.AutoCalculateShape = False
    Me.CloseShape = False
    Me.CopyFromExisting(SourceELMParametric)
  End Sub
#End Region

#Region "Private Members"
  ''' <summary>
  ''' Angle in radians; DrawDimensionReports passes it, through GetAbsoluteRotationalAngle, to
  ''' Math.Cos and Math.Sin.
  ''' </summary>
  Private dRotationAngle As Double = 0
  ''' <summary>
  ''' Nothing assigned to a Double is 0.0, so Length and Thickness start at zero.
  ''' </summary>
  Private dLength As Double = Nothing
  Private dThickness As Double = Nothing
  ''' <summary>
  ''' Held as Object, so any value can be stored here; CopyFromExisting does not copy it.
  ''' </summary>
  Private dElasticityMultiplyer As Object
  ''' <summary>
  ''' Elements attached at this element's start (and, below, its end); each may have lists of its
  ''' own, forming the chains walked by GetBaseStartingItems and GetBaseEndingItems.
  ''' </summary>
  Private oStartingItems As New List(Of AELMParametric)
  Private oEndingItems As New List(Of AELMParametric)
  Private oParentELMParametric As AELMParametric = Nothing
  Private oLengthReferenceLine As New LineComponent
  Private oThicknessReferenceLine As New LineComponent
  Private oVirtualLengthReferenceLine As New LineComponent
#End Region

#Region "Properties"
  ''' <summary>
  ''' Every setter in this region raises OnPropertyChanged even when the new value equals the old
  ''' one, while changing list contents through Add or Clear raises nothing.
  ''' </summary>
  Overridable Property ParentELMParametric As AELMParametric
    Get
      Return oParentELMParametric
    End Get
    Set(value As AELMParametric)
      oParentELMParametric = value
      Me.OnPropertyChanged("ParentELMParametric")
    End Set
  End Property
  Overridable Property RotationAngle As Double
    Get
      Return Me.dRotationAngle
    End Get
    Set(value As Double)
      Me.dRotationAngle = value
      Me.OnPropertyChanged("RotationAngle")
    End Set
  End Property

  Overridable Property StartingItems As List(Of AELMParametric)
    Get
      Return oStartingItems
    End Get
    Set(value As List(Of AELMParametric))
      oStartingItems = value
      Me.OnPropertyChanged("StartingItems")
    End Set
  End Property

  Overridable Property EndingItems As List(Of AELMParametric)
    Get
      Return oEndingItems
    End Get
    Set(value As List(Of AELMParametric))
      oEndingItems = value
      Me.OnPropertyChanged("EndingItems")
    End Set
  End Property

  Overridable Property Length As Double
    Get
      Return dLength
    End Get
    Set(value As Double)
      dLength = value
      Me.OnPropertyChanged("Length")
    End Set
  End Property

  Overridable Property Thickness As Double
    Get
      Return dThickness
    End Get
    Set(value As Double)
      dThickness = value
      Me.OnPropertyChanged("Thickness")
    End Set
  End Property

  Overridable Property LengthReferenceLine As LineComponent
    Get
      Return oLengthReferenceLine
    End Get
    Set(value As LineComponent)
      oLengthReferenceLine = value
      Me.OnPropertyChanged("LengthReferenceLine")
    End Set
  End Property

  Overridable Property ThicknessReferenceLine As LineComponent
    Get
      Return oThicknessReferenceLine
    End Get
    Set(value As LineComponent)
      oThicknessReferenceLine = value
      Me.OnPropertyChanged("ThicknessReferenceLine")
    End Set
  End Property

  Overridable Property VirtualLengthReferenceLine As LineComponent
    Get
      Return oVirtualLengthReferenceLine
    End Get
    Set(value As LineComponent)
      oVirtualLengthReferenceLine = value
      Me.OnPropertyChanged("VirtualLengthReferenceLine")
    End Set
  End Property

  Overridable Property ElasticityMultiplyer As Object
    Get
      Return Me.dElasticityMultiplyer
    End Get
    Set(value As Object)
      Me.dElasticityMultiplyer = value
      Me.OnPropertyChanged("ElasticityMultiplyer")
    End Set
  End Property

  ''' <summary>
  ''' Stays NotSpecified here; CopyFromExisting copies a child only when its ELMType is Standard,
  ''' Dynamic or ELMChain, so a subclass must override this for its instances to be kept when copied
  ''' as child items.
  ''' </summary>
  Overridable ReadOnly Property ELMType As ELMParametricTypes Implements IELMParametric.ELMType
    Get
      Return ELMParametricTypes.NotSpecified
    End Get
  End Property

#End Region

#Region "Methods"
  ''' <summary>
  ''' The base is disposed first, then the parent link is dropped.
  ''' </summary>
  Public Overrides Sub Dispose()
    MyBase.Dispose()
    oParentELMParametric = Nothing
  End Sub

  ''' <summary>
  ''' Recursive: a child that has starting items of its own is replaced by the leaves below it, and
  ''' a child with none is itself a leaf. Example: if this element starts at B and C, B starts at D,
  ''' and C and D start at nothing, the result is D then C. The chains must end, since no element is
  ''' checked for being reached twice.
  ''' </summary>
  Overridable Function GetBaseStartingItems() As List(Of AELMParametric)
    Dim oRet As New List(Of AELMParametric)
    For Each oELM As AELMParametric In Me.StartingItems
      If oELM.StartingItems.Count > 0 Then
        oRet.AddRange(oELM.GetBaseStartingItems)
      Else
        oRet.Add(oELM)
      End If
    Next
    Return oRet
  End Function

  ''' <summary>
  ''' Mirror of GetBaseStartingItems over EndingItems, with the same leaf rule and order.
  ''' </summary>
  Overridable Function GetBaseEndingItems() As List(Of AELMParametric)
    Dim oRet As New List(Of AELMParametric)
    For Each oELM As AELMParametric In Me.EndingItems
      If oELM.EndingItems.Count > 0 Then
        oRet.AddRange(oELM.GetBaseEndingItems)
      Else
        oRet.Add(oELM)
      End If
    Next
    Return oRet
  End Function


  Overridable Function GetAllConnectionPoints() As List(Of KeyValuePair(Of String, PointD))
    Throw New Exception("Not Implemented Yet!!!")
  End Function

  Overridable Function GetAllUnusedConnectionPoints() As List(Of KeyValuePair(Of String, PointD))
    Throw New Exception("Not Implemented Yet!!!")
  End Function

  ''' <summary>
  ''' Pivots on the centre of the bounding box; for example StartX 10, Width 4, StartY 0, Height 6
  ''' gives the pivot (12, 3).
  ''' </summary>
  Overloads Sub Rotate(ByVal Radians As Double)
    Rotate(New PointD(Me.StartX + Me.Width / 2.0, Me.StartY + Me.Height / 2.0), Radians)
  End Sub

  Overridable Overloads Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double)
    Throw New Exception("Not Implemented Yet!!!")
  End Sub

  Overrides Sub Translate(ReferencePoint As PointD, DestinationPoint As PointD)
    Throw New Exception("Not Implemented Yet!!!")
  End Sub

  Overridable Overloads Sub FlipVertically()
    FlipVertically(New PointD(Me.StartX + Me.Width / 2.0, Me.StartY + Me.Height / 2.0))
  End Sub

  Overridable Overloads Sub FlipVertically(ByVal ReferencePoint As PointD)
    Throw New Exception("Not Implemented Yet!!!")
  End Sub

  Overridable Overloads Sub FlipHorizontally()
    FlipHorizontally(New PointD(Me.StartX + Me.Width / 2.0, Me.StartY + Me.Height / 2.0))
  End Sub

  Overridable Overloads Sub FlipHorizontally(ByVal ReferencePoint As PointD)
    Throw New Exception("Not Implemented Yet!!!")
  End Sub

  ''' <summary>
  ''' Swaps contents, not list objects: the starting items go to a temporary list first because
  ''' StartingItems is cleared before being refilled, and anyone holding either list sees the new
  ''' contents.
  ''' </summary>
  Sub SwapStartingEndingItems()
    Dim oTempHolder As New List(Of AELMParametric)
    oTempHolder.AddRange(Me.StartingItems)
    Me.StartingItems.Clear()
    Me.StartingItems.AddRange(Me.EndingItems)
    Me.EndingItems.Clear()
    Me.EndingItems.AddRange(oTempHolder)
  End Sub
  ''' <summary>
  ''' Appends one layer to the base's reports even when ReportLocations.ELMLength is false, in which
  ''' case that layer is empty.
  ''' </summary>
  Public Overrides Function DrawDimensionReports(ReportLocations As StandardDimensionReportingLocations) As ArrayList
    Dim alRet As ArrayList = MyBase.DrawDimensionReports(ReportLocations)
    Dim oDimLyr As New Controls.RenderControl.Primes.LayerContainer("Dimension Reporting")
    If ReportLocations.ELMLength Then
      'Get the Angle...
      Dim dReportingOffset, dAngle As Double
      dReportingOffset = ReportLocations.ELMReportingOffset
      ' dAngle is the rotation plus π/2, and the offset below adds another π/2, so each endpoint
      ' moves along rotation + π; with rotation 0 and offset 5, both endpoints move 5 units in the
      ' negative X direction.
      dAngle = Me.GetAbsoluteRotationalAngle + (Math.PI / 2.0)
      Dim sText As String
      ' A non-empty override text wins; otherwise the reference line's length is rounded to
      ' DecimalTolerance places, e.g. 12.3456 with 2 gives 12.35.
      If ReportLocations.ELMLengthTextOverride.Length > 0 Then
        sText = ReportLocations.ELMLengthTextOverride
      Else
        sText = Math.Round(LengthReferenceLine.Length, ReportLocations.DecimalTolerance).ToString
      End If
      ' Both endpoints of LengthReferenceLine move by the same offset vector, so the dimension
      ' line is parallel to it and of equal length.
      oDimLyr.AddPrime(New Controls.RenderControl.Primes.DrawDimensionLine(Me.LengthReferenceLine.StartPoint.X + (dReportingOffset * Math.Cos(dAngle + (Math.PI / 2.0))), Me.LengthReferenceLine.StartPoint.Y + (dReportingOffset * Math.Sin(dAngle + (Math.PI / 2.0))), Me.LengthReferenceLine.EndPoint.X + (dReportingOffset * Math.Cos(dAngle + (Math.PI / 2.0))), Me.LengthReferenceLine.EndPoint.Y + (dReportingOffset * Math.Sin(dAngle + (Math.PI / 2.0))), 0, sText, 10, System.Drawing.Color.White, "Arial", 0, Controls.RenderControl.Primes.DimensionOrientation.Aligned, True))
    End If
    alRet.Add(oDimLyr)
    Return alRet
  End Function

  ''' <summary>
  ''' Passes Me to the private overload, which returns that element's own RotationAngle;
  ''' ParentELMParametric is not consulted.
  ''' </summary>
  Overloads Function GetAbsoluteRotationalAngle() As Double
    Return MyClass.GetAbsoluteRotationalAngle(Me)
  End Function
  Private Overloads Function GetAbsoluteRotationalAngle(ByVal SourceELM As AELMParametric) As Double
    Dim dRet As Double
    dRet = SourceELM.RotationAngle
    Return dRet
  End Function

  ''' <summary>
  ''' Clears and rebuilds both item lists from the source, building a new ELMParametric,
  ''' DynamicELMParametric or ELMChainParametric from each child according to its ELMType; children
  ''' of any other type are skipped. Scalars, settings and the three reference lines are then
  ''' assigned from the source through the setters, so each raises OnPropertyChanged.
  ''' </summary>
  Overloads Sub CopyFromExisting(ByVal SourceObject As AELMParametric)
    MyBase.CopyFromExisting(SourceObject)
    Me.StartingItems.Clear()
    For Each oItem As AELMParametric In SourceObject.StartingItems
      Select Case oItem.ELMType
        Case ELMParametricTypes.Standard
          Me.StartingItems.Add(New ELMParametric(oItem))
        Case ELMParametricTypes.Dynamic
          Me.StartingItems.Add(New DynamicELMParametric(oItem))
        Case ELMParametricTypes.ELMChain
          Me.StartingItems.Add(New ELMChainParametric(oItem))
      End Select
    Next
    Me.EndingItems.Clear()
    For Each oItem As AELMParametric In SourceObject.EndingItems
      Select Case oItem.ELMType
        Case ELMParametricTypes.Standard
          Me.EndingItems.Add(New ELMParametric(oItem))
        Case ELMParametricTypes.Dynamic
          Me.EndingItems.Add(New DynamicELMParametric(oItem))
        Case ELMParametricTypes.ELMChain
          Me.EndingItems.Add(New ELMChainParametric(oItem))
      End Select
    Next
    Me.Length = SourceObject.Length
    Me.Thickness = SourceObject.Thickness

    Me.RotationAngle = SourceObject.RotationAngle
    Me.DimensionReportingSettings = SourceObject.DimensionReportingSettings
    Me.LengthReferenceLine = SourceObject.LengthReferenceLine
    Me.ThicknessReferenceLine = SourceObject.ThicknessReferenceLine
    Me.VirtualLengthReferenceLine = SourceObject.VirtualLengthReferenceLine
  End Sub

#End Region


End Class
