Public Class SpecialConfigurationParametric
    Inherits AAdvacnedDrawingParametric

#Region "Constructors"

    Public Sub New()
        MyBase.New()

    End Sub

#End Region

#Region "Delegates"

    ''' <summary>
    ''' The delegate takes no arguments, so a handler must work out from its own state what changed.
    ''' </summary>
    Public Delegate Sub RecalculationRequired()

#End Region

#Region "Properties"


    ''' <summary>
    ''' This is Nothing by default. While it is Nothing, Recalculate does nothing at all.
    ''' </summary>
    Private oRecalculationRequiredHandler As RecalculationRequired = Nothing
    ''' <summary>
    ''' Gets or sets a delegate for handling a recalculation request on this parametric.
    ''' You should set this to a delegate with a body that does the following (In Order)
    ''' <Order>
    '''     <Step>Resets the <see cref="CustomProperties">CustomProperties</see> dictionary with correct values</Step>
    '''     <Step>Cycles through the <see cref="ChildParametrics">ChildParametrics</see> nad sets them appropriately</Step>
    '''     <Step>Adds the Child parametrics to the appropriate <see cref="ADPParent.Children">Children</see> collection</Step>
    '''     <Step>Sets the <see cref="AAdvacnedDrawingParametric.Recalculate">Recalculate</see>() on all the desired Children.</Step>
    ''' </Order>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RecalculationRequiredHandler() As RecalculationRequired
        Get
            Return oRecalculationRequiredHandler
        End Get
        Set(ByVal value As RecalculationRequired)
            oRecalculationRequiredHandler = value
            OnPropertyChanged("RecalculationRequiredHandler")
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty dictionary. The setter accepts Nothing without a check.
    ''' </summary>
    Private oCustomProperties As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Gets or sets a list of custom properties this parametric will share with its children.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CustomProperties() As Dictionary(Of String, Object)
        Get
            Return oCustomProperties
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            oCustomProperties = value
            OnPropertyChanged("CustomProperties")
        End Set
    End Property

    Private oChildParametrics As New List(Of AAdvacnedDrawingParametric)
    ''' <summary>
    ''' Gets or sets the list of child parametrics that this one is responsible for.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ChildParametrics() As List(Of AAdvacnedDrawingParametric)
        Get
            Return oChildParametrics
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            oChildParametrics = value
            OnPropertyChanged("ChildParametrics")
        End Set
    End Property


#End Region

#Region "Functions"

    ''' <summary>
    ''' This override does no geometry work of its own. It only invokes
    ''' RecalculationRequiredHandler, which is expected to reposition and recalculate the children.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ''We Shouldn't do anything about recalculation on a special panel, just notify the parent parametric that
        ''something has changed so that it can run its recalc handlers.
        If Not IsNothing(RecalculationRequiredHandler) Then RecalculationRequiredHandler.Invoke()

    End Sub

    ''' <summary>
    ''' Returns all the draw layers for both this parametric and all the children
    ''' </summary>
    ''' <param name="oALLayers"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        ' This parametric's own layers come first, then each child's layers in ChildParametrics
        ' order. All of them are built with the same oALLayers.
        Dim oDrawLayers As New System.Collections.ArrayList

        ''Get my layers
        oDrawLayers.AddRange(MyBase.DrawMeLayers(oALLayers))

        ''Get all child draw layers
        For Each oDrawChild As AAdvacnedDrawingParametric In ChildParametrics
            If ShouldDrawChildParametric(oDrawChild) Then oDrawLayers.AddRange(oDrawChild.DrawMeLayers(oALLayers))
        Next

        Return oDrawLayers
    End Function

    ''' <summary>
    ''' Whether DrawMeLayers draws a child: every child, unless a configuration hides one (CrossBuck's split rails).
    ''' </summary>
    Protected Overridable Function ShouldDrawChildParametric(ByVal child As AAdvacnedDrawingParametric) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Draws the this Special and its child parametrics in one stack as opposed to here being moved by the main rendering loop.
    ''' </summary>
    ''' <param name="XLocation"></param>
    ''' <param name="YLocation"></param>
    ''' <param name="DrawReporting"></param>
    ''' <param name="ReportingSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oDrawLayers As New System.Collections.ArrayList
        ' Drawing happens on a copy so that Translate does not move this parametric. The copy
        ' gets its own empty ChildParametrics so that only its own layers are drawn from it.
        Dim oSP As New SpecialConfigurationParametric

        ''Create the special parametric but don't draw it.
        oSP.CopyFromExisting(Me)
        oSP.ChildParametrics = New List(Of AAdvacnedDrawingParametric)
        oSP.Translate(New PointD(oSP.StartX, oSP.StartY), New PointD(XLocation, YLocation))

        ''I need to increment the X location by my width before I draw my children
        ''We assume the special parametric is placed in the bottom right, and we are stacking to the left bottom to top.
        oDrawLayers.AddRange(oSP.DrawMeLayers(Nothing))
        ' X advances by this width plus a 5 unit gap, so the children stack beside it and share
        ' the Y reference. For example, X 100 with width 30 puts the children at X 135. Before
        ' drawing, each child lowers the ByRef YLocation by its height plus 5. From Y 0, heights
        ' 20 and 10 place the children at -25 and -40.
        XLocation += oSP.Width + 5

        ''In this and any ADPStack override I need to position and draw my children.
        ''They share the Y reference, they don't share the X reference.
        For Each oChildADP As AAdvacnedDrawingParametric In Me.ChildParametrics

            ''Increment the self stacking direction so they don't draw on top of each other
            ''In this case Y
            YLocation -= (oChildADP.Height + 5)

            ''Tell the child to draw himself at the reference I just incremented to.
            oDrawLayers.AddRange(oChildADP.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        Next

        ''RE-increment the stacking reference back to what it was before I increment it one last time.
        XLocation -= oSP.Width + 5

        ' Before returning, X is stepped back by the same width plus 5. Y keeps the last child's
        ' position, so the caller sees the vertical space used.
        Return oDrawLayers
    End Function

    ''' <summary>
    ''' A method for copying an existing SpecialConfigurationParametric onto this newly created one.
    ''' </summary>
    ''' <param name="SourceObject"></param>
    ''' <remarks></remarks>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As SpecialConfigurationParametric)

        MyBase.CopyFromExisting(SourceObject)

        ' These are reference assignments. The copy and the source share the same handler,
        ' dictionary and child list, so adding a child to one adds it to the other.
        oRecalculationRequiredHandler = SourceObject.oRecalculationRequiredHandler
        oCustomProperties = SourceObject.oCustomProperties
        oChildParametrics = SourceObject.oChildParametrics

    End Sub

    ''' <summary>
    ''' Clones this object and all its sub items.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Function Clone() As SpecialConfigurationParametric

        ' Because of the shared references, the clone's CustomProperties and ChildParametrics are
        ' the source's own instances.
        Clone = New SpecialConfigurationParametric
        Clone.CopyFromExisting(Me)

    End Function

#End Region

#Region "Enumerations"

    Public Enum StandardSpecialTypes
        NotSpecified = 0
        CrossBuck = 1
        CircleInsert = 2
        ThreeBottomTwoTop = 3
        ClippedCorners = 4
        [Special] = 5
        ' Members the PK libraries name (appended).
        Circle = 22
        ClippedCornersPattern = 23
        CornerRadius = 24
        Corners = 25
        CrossBucks = 26
        DoubleCrossBuck = 27
        OnePanelRadius = 28
        SpecialPattern = 29
        ThreeBottomTwoTopPattern = 30
        WoodInsertPanel = 31
        ' Members the PK libraries name (appended).
        CircleInset = 50
        NotSet = 51
    End Enum
#End Region

#Region "Extended Properties (MUST BE OVERRIDDEN TO RETURN APPROPRIATE VALUES NORMAL ARE BELOW)"

    ''' <summary>
    ''' The base returns Special. Subclasses override this to report their own configuration.
    ''' </summary>
    Public Overridable ReadOnly Property StandardSpecialPanelType() As SpecialConfigurationParametric.StandardSpecialTypes
        Get
            Return SpecialConfigurationParametric.StandardSpecialTypes.Special
        End Get
    End Property

#End Region

End Class
