' Defines an abstract drawing parametric for an element with a length, thickness, rotation angle
' and elasticity multiplier, three reference lines, an optional parent and two lists of connected
' elements at its start and end. Property setters store the value and raise a change notification
' named after the property. GetBaseStartingItems and GetBaseEndingItems flatten nested connections
' down to the items that have no further connections. CopyFromExisting rebuilds both connection
' lists by constructing a new concrete element for each source item, chosen by its ELMType.
' DrawDimensionReports adds a length dimension line, offset sideways from the length reference
' line, to what the base class reports.
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl
Imports System.Drawing

''' ----------------------------------------------------------------------------
''' Project :   ParadigmPlus
''' Define a new abstract base class which implements the new
''' IELMParametric interface which removed the reliance on
''' the IELMParent interface
''' ----------------------------------------------------------------------------
Public MustInherit Class AELMParametric
    Inherits AAdvacnedDrawingParametric
    Implements IELMParametric

#Region "   Member Variables "

    ''' <summary>
    ''' Rotation, length and thickness start at zero; the rotation angle is in radians and sets the
    ''' dimension orientation in DrawDimensionReports.
    ''' </summary>
    Private dRotationAngle As Double = 0.0
    Private dLength As Double = 0.0
    Private dThickness As Double = 0.0
    Private dElasticityMultiplyer As Double
    ''' <summary>
    ''' The starting and ending lists can be replaced wholesale through their setters, so code still
    ''' holding an old list reference keeps working on the old list.
    ''' </summary>
    Private oStartingItems As New List(Of AELMParametric)
    Private oEndingItems As New List(Of AELMParametric)
    ''' <summary>
    ''' The parent is Nothing until it is set, and is reset to Nothing on Dispose.
    ''' </summary>
    Private oParentELMParametric As AELMParametric = Nothing

    ''' <summary>
    ''' The reference lines start as new empty components; LengthReferenceLine supplies the
    ''' endpoints and the measured length for the length dimension.
    ''' </summary>
    Private oLengthReferenceLine As New LineComponent
    Private oThicknessReferenceLine As New LineComponent
    Private oVirtualLengthReferenceLine As New LineComponent

#End Region ' Member Variables

#Region "   Initialization "

    ''' <summary>
    ''' Both base flags are turned off for every element built through this constructor, including
    ''' through the copy constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.AutoCalculateShape = False
        Me.CloseShape = False
    End Sub

    ''' <summary>
    ''' Copy constructor
    ''' </summary>
    Public Sub New(ByVal SourceELMParametric As AELMParametric)
        ' The chained constructor already sets both flags; the source state is copied last, after
        ' initialisation is complete.
        Me.New()
        Me.AutoCalculateShape = False
        Me.CloseShape = False
        Me.CopyFromExisting(SourceELMParametric)
    End Sub

    ''' <summary>
    ''' When disposing, clear any references to other ELMs
    ''' to prevent memory leaks in case anything else 
    ''' is still holding onto this ELM
    ''' </summary>
    Public Overrides Sub Dispose()
        ' The base is disposed first; only the parent link is cleared here, and the starting and
        ' ending lists keep their contents.
        MyBase.Dispose()
        Me.oParentELMParametric = Nothing
    End Sub

#End Region ' Initialization

#Region "   Properties "

    ''' <summary>
    ''' Every setter in this region follows one pattern: store the value, then raise
    ''' OnPropertyChanged with the property name, without comparing against the old value, so
    ''' assigning an unchanged value still notifies.
    ''' </summary>
    Public Overridable Property ParentELMParametric() As AELMParametric Implements IELMParametric.ParentELMParametric
        Get
            Return Me.oParentELMParametric
        End Get
        Set(ByVal value As AELMParametric)
            Me.oParentELMParametric = value
            Me.OnPropertyChanged("ParentELMParametric")
        End Set
    End Property

    '''<Summary>
    ''' RotationAngle in radians
    '''</Summary> 
    Public Overridable Property RotationAngle() As Double Implements IELMParametric.RotationAngle
        Get
            Return Me.dRotationAngle
        End Get
        Set(ByVal Value As Double)
            Me.dRotationAngle = Value
            Me.OnPropertyChanged("RotationAngle")
        End Set
    End Property

    Public Overridable Property StartingItems() As System.Collections.Generic.List(Of AELMParametric) Implements IELMParametric.StartingItems
        Get
            Return Me.oStartingItems
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of AELMParametric))
            Me.oStartingItems = Value
            Me.OnPropertyChanged("StartingItems")
        End Set
    End Property

    Public Overridable Property EndingItems() As System.Collections.Generic.List(Of AELMParametric) Implements IELMParametric.EndingItems
        Get
            Return Me.oEndingItems
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of AELMParametric))
            Me.oEndingItems = Value
            Me.OnPropertyChanged("EndingItems")
        End Set
    End Property

    Public Overridable Property Length() As Double Implements IELMParametric.Length
        Get
            Return Me.dLength
        End Get
        Set(ByVal Value As Double)
            Me.dLength = Value
            Me.OnPropertyChanged("Length")
        End Set
    End Property

    Public Overridable Property Thickness() As Double Implements IELMParametric.Thickness
        Get
            Return Me.dThickness
        End Get
        Set(ByVal Value As Double)
            Me.dThickness = Value
            Me.OnPropertyChanged("Thickness")
        End Set
    End Property

    Public Overridable Property LengthReferenceLine() As LineComponent
        Get
            Return Me.oLengthReferenceLine
        End Get
        Set(ByVal value As LineComponent)
            Me.oLengthReferenceLine = value
            Me.OnPropertyChanged("LengthReferenceLine")
        End Set
    End Property

    Public Overridable Property ThicknessReferenceLine() As LineComponent
        Get
            Return Me.oThicknessReferenceLine
        End Get
        Set(ByVal value As LineComponent)
            Me.oThicknessReferenceLine = value
            Me.OnPropertyChanged("ThicknessReferenceLine")
        End Set
    End Property

    Public Overridable Property VirtualLengthReferenceLine() As LineComponent
        Get
            Return Me.oVirtualLengthReferenceLine
        End Get
        Set(ByVal value As LineComponent)
            Me.oVirtualLengthReferenceLine = value
            Me.OnPropertyChanged("VirtualLengthReferenceLine")
        End Set
    End Property

    Public Overridable Property ElasticityMultiplyer() As Double
        Get
            Return Me.dElasticityMultiplyer
        End Get
        Set(ByVal value As Double)
            Me.dElasticityMultiplyer = value
            OnPropertyChanged("ElasticityMultiplyer")
        End Set
    End Property

    ''' <summary>
    ''' Returns NotSpecified at this level; CopyFromExisting dispatches on this value, so a
    ''' connected item that reports NotSpecified is not copied.
    ''' </summary>
    Public Overridable ReadOnly Property ELMType() As ELMParametricTypes Implements IELMParametric.ELMType
        Get
            Return PKLibrary.ELMParametricTypes.NotSpecified
        End Get
    End Property

#End Region ' Properties

#Region "   Public Methods "

    ''' <summary>
    ''' Walks the starting items depth first and returns only leaves: an item with its own starting
    ''' items is replaced by its leaves. Example: if this element starts with B and C, and B starts
    ''' with D, the result is [D, C]. Recursion stops only at items whose StartingItems is empty,
    ''' and an empty list here yields an empty result.
    ''' </summary>
    Public Overridable Function GetBaseStartingItems() As System.Collections.Generic.List(Of AELMParametric) Implements IELMParametric.GetBaseStartingItems
        Dim oReturnCollection As New List(Of AELMParametric)
        For Each oELM As AELMParametric In Me.StartingItems
            If oELM.StartingItems.Count > 0 Then
                oReturnCollection.AddRange(oELM.GetBaseStartingItems)
            Else
                oReturnCollection.Add(oELM)
            End If
        Next

        Return oReturnCollection
    End Function 'GetBaseStartingItems

    ''' <summary>
    ''' Mirrors GetBaseStartingItems over EndingItems: if this element ends with B and C, and C ends
    ''' with E and F, the result is [B, E, F].
    ''' </summary>
    Public Overridable Function GetBaseEndingItems() As System.Collections.Generic.List(Of AELMParametric) Implements IELMParametric.GetBaseEndingItems
        Dim oReturnCollection As New List(Of AELMParametric)
        For Each oELM As AELMParametric In Me.EndingItems
            If oELM.EndingItems.Count > 0 Then
                oReturnCollection.AddRange(oELM.GetBaseEndingItems)
            Else
                oReturnCollection.Add(oELM)
            End If
        Next

        Return oReturnCollection
    End Function 'GetBaseEndingItems

    Public Overridable Function GetAllConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD)) Implements IELMParametric.GetAllConnectionPoints
        Throw New Exception("Not Implemented Yet!!!")
    End Function

    Public Overridable Function GetAllUnusedConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD)) Implements IELMParametric.GetAllUnusedConnectionPoints
        Throw New Exception("Not Implemented Yet!!!")
    End Function

    Public Overloads Sub Rotate(ByVal Radians As Double)
        Me.Rotate(New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height / 2), Radians)
    End Sub

    Public Overridable Overloads Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double)
        Throw New Exception("Not Implemented Yet!!!")
    End Sub

    Public Overrides Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD)
        Throw New Exception("Not Implemented Yet!!!")
    End Sub

    Public Overridable Overloads Sub FlipVertically()
        Me.FlipVertically(New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height / 2))
    End Sub

    Public Overridable Overloads Sub FlipVertically(ByVal ReferencePoint As PointD)
        Throw New Exception("Not Implemented Yet!!!")
    End Sub

    Public Overridable Overloads Sub FlipHorizontally()
        Me.FlipHorizontally(New PointD(Me.StartX + Me.Width / 2, Me.StartY + Me.Height / 2))
    End Sub

    Public Overridable Overloads Sub FlipHorizontally(ByVal ReferencePoint As PointD)
        Throw New Exception("Not Implemented Yet!!!")
    End Sub


    ''' <summary>
    ''' The starting items are copied into a separate list before StartingItems is cleared, since
    ''' clearing first would lose them. The two list objects stay in place and only their contents
    ''' are exchanged.
    ''' </summary>
    Public Sub SwapStartingEndingItems() Implements IELMParametric.SwapStartingEndingItems

        Dim oTempItems As New List(Of AELMParametric)
        oTempItems.AddRange(Me.StartingItems)
        Me.StartingItems.Clear()
        Me.StartingItems.AddRange(Me.EndingItems)
        Me.EndingItems.Clear()
        Me.EndingItems.AddRange(oTempItems)
    End Sub

    ''' <summary>
    ''' Builds on the base report list and always appends one layer named "Dimension Reporting",
    ''' which stays empty when ELMLength is off.
    ''' </summary>
    Public Overrides Function DrawDimensionReports(ByVal ReportLocations As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oArrayList As ArrayList = MyBase.DrawDimensionReports(ReportLocations)

        Dim oLayerContainer As New LayerContainer("Dimension Reporting")

        If ReportLocations.ELMLength Then
            Dim dOffset As Double = ReportLocations.ELMReportingOffset
            ' The offset direction below adds another quarter turn, so the dimension is shifted by
            ' dOffset along angle RotationAngle + π. Example: rotation 0 and offset 10 give
            ' direction π, where cos is -1 and sin is 0, so both endpoints move 10 units toward
            ' negative X.
            Dim dRotationAngle As Double = Me.GetAbsoluteRotationalAngle + Math.PI / 2 'We want this to start as zero vertical, incrementing to the right (clockwise)
            Dim dText As String
            ' A non-empty override text replaces the measured value; otherwise the reference line
            ' length is rounded to DecimalTolerance places, so 12.3456 with 2 places becomes
            ' "12.35".
            If ReportLocations.ELMLengthTextOverride.Length > 0 Then
                dText = ReportLocations.ELMLengthTextOverride
            Else
                dText = Math.Round(Me.LengthReferenceLine.Length, ReportLocations.DecimalTolerance).ToString
            End If
            ' Both endpoints of LengthReferenceLine move by the same offset vector, so the
            ' dimension line keeps the reference line's length and direction and sits beside it;
            ' it is drawn in white Arial with angle orientation.
            oLayerContainer.AddPrime(New DrawDimensionLine(Me.LengthReferenceLine.StartPoint.X + dOffset * Math.Cos(dRotationAngle + (Math.PI / 2)), Me.LengthReferenceLine.StartPoint.Y + dOffset * Math.Sin(dRotationAngle + (Math.PI / 2)), Me.LengthReferenceLine.EndPoint.X + dOffset * Math.Cos(dRotationAngle + (Math.PI / 2)), Me.LengthReferenceLine.EndPoint.Y + dOffset * Math.Sin(dRotationAngle + (Math.PI / 2)), dRotationAngle, dText, 10, Color.White, "Arial", 0, DimensionOrientation.Angle, True))
        End If

        oArrayList.Add(oLayerContainer)
        Return oArrayList
    End Function

    ''' <summary>
    ''' Delegates to the private overload with this element; the result is the element's own
    ''' RotationAngle, with nothing added from ParentELMParametric.
    ''' </summary>
    Public Function GetAbsoluteRotationalAngle() As Double Implements IELMParametric.GetAbsoluteRotationalAngle
        Return Me.GetAbsoluteRotationalAngle(Me)
    End Function

    Private Function GetAbsoluteRotationalAngle(ByVal SourceELM As AELMParametric) As Double
        Dim dAngle As Double = SourceELM.RotationAngle
        Return dAngle
    End Function


#End Region ' Public Methods

    ''' <summary>
    ''' The base class copies its own state first; the ELM-specific part runs only when the source
    ''' is an AELMParametric, otherwise only the base state is copied.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oSourceELM As AELMParametric = TryCast(SourceObject, AELMParametric)
        If Not oSourceELM Is Nothing Then
            ' Each source starting item is rebuilt through the copy constructor of its concrete
            ' type, chosen by ELMType, so this element receives new objects rather than the
            ' source's items. An item reporting Standard must actually be an ELMParametric, and
            ' likewise for Dynamic and ELMChain, or DirectCast throws InvalidCastException; items
            ' with any other ELMType are skipped.
            Me.StartingItems.Clear()
            For Each oELM As AELMParametric In oSourceELM.StartingItems
                Select Case oELM.ELMType
                    Case PKLibrary.ELMParametricTypes.Standard
                        Me.StartingItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                    Case PKLibrary.ELMParametricTypes.Dynamic
                        Me.StartingItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                    Case PKLibrary.ELMParametricTypes.ELMChain
                        Me.StartingItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
                End Select
            Next
            ' Ending items go through the same type dispatch as the starting items.
            Me.EndingItems.Clear()
            For Each oELM As AELMParametric In oSourceELM.EndingItems
                Select Case oELM.ELMType
                    Case PKLibrary.ELMParametricTypes.Standard
                        Me.EndingItems.Add(New ELMParametric(DirectCast(oELM, ELMParametric)))
                    Case PKLibrary.ELMParametricTypes.Dynamic
                        Me.EndingItems.Add(New DynamicELMParametric(DirectCast(oELM, DynamicELMParametric)))
                    Case PKLibrary.ELMParametricTypes.ELMChain
                        Me.EndingItems.Add(New ELMChainParametric(DirectCast(oELM, ELMChainParametric)))
                End Select
            Next
            ' The scalar values and reference lines are assigned through the property setters, so
            ' each assignment raises its own change notification.
            Me.Length = oSourceELM.Length
            Me.Thickness = oSourceELM.Thickness
            Me.RotationAngle = oSourceELM.RotationAngle
            Me.DimensionReportingSettings = oSourceELM.DimensionReportingSettings
            Me.LengthReferenceLine = oSourceELM.LengthReferenceLine
            Me.ThicknessReferenceLine = oSourceELM.ThicknessReferenceLine
            Me.VirtualLengthReferenceLine = oSourceELM.VirtualLengthReferenceLine
        End If
    End Sub

End Class 'AELMParametric
