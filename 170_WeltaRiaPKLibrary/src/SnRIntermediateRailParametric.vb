Imports System.Xml


''' <summary>
''' An intermediate rail that can hold decorative glass inserts, keyed by name in
''' RailConfigurationItems, and can take its height from a continuous rail that spans the door.
''' </summary>
Public Class SnRIntermediateRailParametric
    Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' The type of specific rail configuration items that go in the intermediate rail
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum IntermediateRailConfigurationTypes
        ''' <summary>
        ''' The values are saved as integers, so renumbering them changes what existing files
        ''' load as. NotSpecified is the default and is not written.
        ''' </summary>
        NotSpecified = 0
        Bullet
        DiamondBullet
        DoubleScallop
    End Enum


#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of this panel
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        DrawingSettings.LayerName = "Intermediate Rail"
        DrawingSettings.LayerDrawOrder = 110
        DrawingSettings.SelectionOrder = 110

        ShapeLookupList = WeltaRia.PKLibrary.TwoDimensionalShapeMetadataLists.RailList
        CalculationSpecifications = New StileAndRailIntermediateRailCalculationSpecifications(Me)
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Handles tehmproeprties that need to be kepts
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Dispose()
        ' The links to the continuous rail and the parent panel are cleared so the disposed
        ' rail no longer refers to them.
        MyBase.Dispose()
        InheritedContinuousRail = Nothing
        ParentConfigurationPanel = Nothing
    End Sub

    Private oRailConfigurationType As IntermediateRailConfigurationTypes = IntermediateRailConfigurationTypes.NotSpecified
    ''' <summary>
    ''' The rail configuration type that will go into this panel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RailConfigurationType() As IntermediateRailConfigurationTypes
        Get
            Return oRailConfigurationType
        End Get
        Set(ByVal value As IntermediateRailConfigurationTypes)
            oRailConfigurationType = value

            OnPropertyChanged("RailConfigurationType")
        End Set
    End Property


    Private oRailConfigurationItems As New Generic.Dictionary(Of String, AAdvacnedDrawingParametric)
    ''' <summary>
    ''' List of configuration items that go inside rails
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RailConfigurationItems() As Generic.Dictionary(Of String, AAdvacnedDrawingParametric)
        Get
            Return oRailConfigurationItems
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, AAdvacnedDrawingParametric))
            oRailConfigurationItems = value

            OnPropertyChanged("RailConfigurationItems")
        End Set
    End Property

    ''' <summary>
    ''' Each call builds a new list, so changes to the returned list do not affect the
    ''' dictionary.
    ''' </summary>
    Public ReadOnly Property RawRailConfigurationItems() As Generic.List(Of AAdvacnedDrawingParametric)
        Get
            Dim oList As New Generic.List(Of AAdvacnedDrawingParametric)
            For Each kvpItem As KeyValuePair(Of String, AAdvacnedDrawingParametric) In oRailConfigurationItems
                oList.Add(kvpItem.Value)
            Next
            Return oList
        End Get
    End Property


    ''' <summary>
    ''' Accounts for an odd case for left and right rails that have a face dimension they have to adhere to
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RailLocation() As Double
        Get
            ' The getter undoes the setter, so the value set is the value read back.
            If Height > FaceDimension Then Return StartY + (Height / 2)
            Return StartY + (FaceDimension / 2)
        End Get
        Set(ByVal value As Double)
            ' The rail is centred on value using the larger of Height and FaceDimension. With
            ' Height 6 and FaceDimension 4, value 10 gives StartY 7.
            If Height > FaceDimension Then
                StartY = value - (Height / 2)
            Else
                StartY = value - (FaceDimension / 2)
            End If

            OnPropertyChanged("RailLocation")
        End Set
    End Property

    Private bIsInheritedFromContinuousRail As Boolean = False
    ''' <summary>
    ''' Towards true if the rail gets its height settings from continuous rail. When saving to a standard, this flag is NOT saved to the bex
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsInheritedFromContinuousRail() As Boolean
        Get
            Return bIsInheritedFromContinuousRail
        End Get
        Set(ByVal value As Boolean)
            bIsInheritedFromContinuousRail = value

            OnPropertyChanged("IsInheritedFromContinuousRail")
        End Set
    End Property


    Private oInheritedContinuousRail As SnRContinuousIntermediateRailParametric = Nothing
    ''' <summary>
    ''' Gets or sets the continuous rail that passes through this intermediate rail. When saving to a standard, this gets saved to the bex
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InheritedContinuousRail() As SnRContinuousIntermediateRailParametric
        Get
            Return oInheritedContinuousRail
        End Get
        Set(ByVal value As SnRContinuousIntermediateRailParametric)
            oInheritedContinuousRail = value

            OnPropertyChanged("InheritedContinuousRail")
        End Set
    End Property

    Private oParentConfigurationPanel As SnRConfigurationPanelParametric = Nothing
    ''' <summary>
    ''' Gets or sets the parent configuration panel, where this piece resides
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParentConfigurationPanel() As SnRConfigurationPanelParametric
        Get
            Return oParentConfigurationPanel
        End Get
        Set(ByVal value As SnRConfigurationPanelParametric)
            oParentConfigurationPanel = value

            OnPropertyChanged("ParentConfigurationPanel")
        End Set
    End Property

    ''' <summary>
    ''' Gets the door system the configuration panel that this rail resides in lives inside of
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParentDoorSystem() As StileAndRailDoorSystem
        'get the door system from the configuraiton panel
        If Not IsNothing(ParentConfigurationPanel) Then
            Return ParentConfigurationPanel.GetParentDoorSystem()
        End If
        Return Nothing
    End Function

#End Region

#Region "Methods"

#Region "Drawing Methods"
    ''' <summary>
    ''' Gets the type of panel that this object represents
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.IntermediateRail
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRIntermediateRail
        End Get
    End Property


    Public Overrides ReadOnly Property SubUnitType As SubUnitTypes
        Get
            Return SubUnitTypes.Intermediate_Rail
        End Get
    End Property

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' This runs after the base recalculation so the inserts are placed from this rail's
        ' updated StartX, StartY, Width and Height.
        Me.RecalculateRailConfiguration()

        'if the recalc is coming from the panel, dont recalc the panel
        If RecalculationDirection <> RecalculationDirections.FromParent AndAlso Not IsNothing(ParentParametric) Then
            ParentParametric.Recalculate()
        End If

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALComponents As New ArrayList(MyBase.DrawMeLayers(oALLayers))

        'draw all of the inside rail items
        For Each oAAP As AAdvacnedDrawingParametric In RawRailConfigurationItems
            oALComponents.AddRange(oAAP.DrawMeLayers(oALLayers))
        Next

        Return oALComponents
    End Function

    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oComponentList As New ArrayList
        'copy myself first so all my values move around collectively
        Dim oThis As New SnRIntermediateRailParametric
        oThis.CopyFromExisting(Me)
        oThis.Translate(New PointD(oThis.StartX, oThis.StartY), New PointD(XLocation, YLocation))
        ' The clone is moved to the breakout position so this rail stays in place. Unlike the
        ' special panel, XLocation and YLocation are not advanced.
        oComponentList.AddRange(oThis.DrawMeLayers(Nothing))

        'reporting
        If DrawReporting Then
            oComponentList.AddRange(oThis.DrawDimensionReports(ReportingSettings))
        End If

        Return oComponentList
    End Function

    ''' <summary>
    ''' Inahrted to swap out the square for the longways rect
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim oExS As ExtendedShapes = MyBase.RecalculateShapeFromComponents(), oNewExS As ExtendedShapes = oExS

        ' The three plain rectangle shapes become the horizontal rectangle; every other shape
        ' passes through unchanged.
        Select Case oExS
            Case ExtendedShapes.Rectangle, _
                ExtendedShapes.StandardRect, _
                ExtendedShapes.StandardVerticalRect
                oNewExS = ExtendedShapes.StandardHorizontalRect
        End Select

        Return oNewExS
    End Function

#End Region


#Region "Copy/Clone Methods"

    ''' <summary>
    ''' Copies an existing object in its entirety
    ''' </summary>
    ''' <param name="SourceObject">The object to copy</param>
    ''' <remarks></remarks>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As SnRIntermediateRailParametric)
        MyBase.CopyFromExisting(SourceObject)

        'Copy rail config items
        RailConfigurationType = SourceObject.RailConfigurationType
        RailConfigurationItems.Clear()
        For Each kvpItem As KeyValuePair(Of String, AAdvacnedDrawingParametric) In SourceObject.RailConfigurationItems
            ' Each item is copied into a new instance of its own type, so the copy and the
            ' source do not share insert objects.
            Dim oItem As AAdvacnedDrawingParametric = CType(Activator.CreateInstance(kvpItem.Value.GetType()), AAdvacnedDrawingParametric)
            oItem.CopyFromExisting(kvpItem.Value)
            RailConfigurationItems.Add(kvpItem.Key, oItem)
        Next

        ' This runs after the base copy because the setter reads Height and FaceDimension,
        ' which must already hold the source's values.
        RailLocation = SourceObject.RailLocation
        bIsInheritedFromContinuousRail = SourceObject.bIsInheritedFromContinuousRail
        ' The continuous rail and the parent panel are shared references, not cloned.
        oInheritedContinuousRail = SourceObject.oInheritedContinuousRail
        oParentConfigurationPanel = SourceObject.oParentConfigurationPanel
    End Sub

    ''' <summary>
    ''' Clones this object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As SnRIntermediateRailParametric
        Dim oClone As New SnRIntermediateRailParametric
        oClone.CopyFromExisting(Me)

        Return oClone
    End Function

#End Region

#Region "Serialization"

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Dim DefaultMe As New SnRIntermediateRailParametric
        'only write the configuration type if not the default option
        If oRailConfigurationType <> DefaultMe.oRailConfigurationType Then
            Writer.WriteStartElement("RailConfigurationType")
            Writer.WriteAttributeString("Value", CInt(oRailConfigurationType).ToString)
            Writer.WriteEndElement()
        End If

        'write the configuration items
        Writer.WriteStartElement("RailConfigurationItems")
        For Each kvpItem As KeyValuePair(Of String, AAdvacnedDrawingParametric) In oRailConfigurationItems
            Writer.WriteStartElement("RailConfigurationItem")

            Writer.WriteStartElement("Name")
            Writer.WriteAttributeString("Value", kvpItem.Key)
            Writer.WriteEndElement()

            Writer.WriteRaw(kvpItem.Value.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        'remeber the continuous rail stuff
        If bIsInheritedFromContinuousRail <> DefaultMe.bIsInheritedFromContinuousRail Then
            Writer.WriteStartElement("IsInheritedFromContinuousRail")
            Writer.WriteAttributeString("Value", bIsInheritedFromContinuousRail.ToString)
            Writer.WriteEndElement()
        End If

        'Special inherited continuous rail save for standards
        If Not IsNothing(oInheritedContinuousRail) Then
            Writer.WriteStartElement("InheritedContinuousRailID")
            ' The rail is saved by its ID, and loading finds it again by matching that ID.
            Writer.WriteAttributeString("Value", oInheritedContinuousRail.ID.ToString)
            Writer.WriteEndElement()
        End If

    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        'get the standard value from the node iteself and remember it

        Dim sError As String = ""

        Select Case SourceNode.Name
            Case "RailConfigurationType"
                If FoundStandardValue.Length > 0 Then
                    oRailConfigurationType = CType(Integer.Parse(FoundStandardValue), IntermediateRailConfigurationTypes)
                End If
            Case "RailConfigurationItems"
                'do nothing all of these items will be added later


            Case "IsInheritedFromContinuousRail"
                If FoundStandardValue.Length > 0 Then
                    ' This reads back the "True" or "False" text that Boolean.ToString writes
                    ' on save.
                    bIsInheritedFromContinuousRail = Boolean.Parse(FoundStandardValue)
                End If
            Case "InheritedContinuousRailID"
                If FoundStandardValue.Length > 0 Then
                    ' The rail is resolved only when the door system is reachable through
                    ' ParentConfigurationPanel and already lists the matching continuous rail.
                    ' Otherwise InheritedContinuousRail stays Nothing without an error. A
                    ' malformed ID makes the Guid constructor throw.
                    Dim oDoorSystem As StileAndRailDoorSystem = GetParentDoorSystem()
                    If Not IsNothing(oDoorSystem) Then
                        For Each oContinousRail As SnRContinuousIntermediateRailParametric In oDoorSystem.ContinuousRails
                            If oContinousRail.ID = New Guid(FoundStandardValue) Then
                                'FOUND THE CONTINUOUS RAIL
                                InheritedContinuousRail = oContinousRail
                                Exit For
                            End If
                        Next
                    End If
                End If
            Case Else
                sError &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sError
    End Function

#End Region

#Region "Other Methods"

    ''' <summary>
    ''' Recalculates the rail configuration
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RecalculateRailConfiguration()
        Select Case RailConfigurationType
            Case IntermediateRailConfigurationTypes.Bullet
                RecalculateBulletRailConfiguration()
            Case IntermediateRailConfigurationTypes.DiamondBullet
                RecalculateDiamondBulletRailConfiguration()
            Case IntermediateRailConfigurationTypes.DoubleScallop
                RecalculateDoubleScallopRailConfiguration()
            Case Else
                'clear out all poissible contents, for the NotSPecific type
                RailConfigurationItems.Clear()
        End Select
    End Sub

#Region "Bullet Rail"
    ''' <summary>
    ''' Recalculate the bullet rail configuration
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RecalculateBulletRailConfiguration()
        Dim oBulletCircle As AAdvacnedDrawingParametric = Nothing

        'get the circle or create a new one
        If RailConfigurationItems.ContainsKey("Bullet") Then
            oBulletCircle = RailConfigurationItems("Bullet")
        Else
            oBulletCircle = New SnRGlassPanelParametric
        End If

        'based on my shape, build the circle, else clear and reset the panel configuration type
        Select Case Me.Shape
            Case WeltaRia.PKLibrary.ExtendedShapes.ArchOutInvArchIn, WeltaRia.PKLibrary.ExtendedShapes.TrueCircleRail

                'get the radius for the circle
                Dim dRad As Double = 0
                If Width > Height Then
                    ' When the rail is wider than tall, 5 is taken off the height, leaving 2.5
                    ' above and below. With Width 30 and Height 25, the radius is 10 and a
                    ' 20-wide circle is centred in the rail.
                    dRad = (Height - 5) / 2
                Else
                    ' Otherwise the circle spans the full width.
                    dRad = Width / 2
                End If

                oBulletCircle.Shape = ExtendedShapes.FullCircle
                oBulletCircle.StartX = Me.StartX + (Me.Width / 2) - dRad
                oBulletCircle.StartY = Me.StartY + (Me.Height / 2) - dRad
                oBulletCircle.Width = dRad * 2
                oBulletCircle.Height = dRad * 2
                oBulletCircle.Radius = dRad

                oBulletCircle.Recalculate()
            Case ExtendedShapes.BulletRail
                ' The circle stays inside the rail's face. With Radius 12 and FaceDimension 4,
                ' the circle radius is 10.
                Dim dRad As Double = Radius - (FaceDimension / 2)

                oBulletCircle.Shape = ExtendedShapes.FullCircle
                oBulletCircle.StartX = Me.StartX + (Me.Width / 2) - dRad
                oBulletCircle.StartY = Me.StartY + (Me.Height / 2) - dRad
                oBulletCircle.Width = dRad * 2
                oBulletCircle.Height = dRad * 2
                oBulletCircle.Radius = dRad

                oBulletCircle.Recalculate()
            Case Else
                ' For any other shape, only the type is reset here and the existing items stay
                ' for this pass. The next recalculation then clears them through the
                ' NotSpecified branch.
                RailConfigurationType = IntermediateRailConfigurationTypes.NotSpecified
                oBulletCircle = Nothing
        End Select


        'set the object based on if its null or not
        If Not IsNothing(oBulletCircle) Then
            ' When the key exists, oBulletCircle is that same stored object, so this copies it
            ' onto itself. A new circle replaces everything stored, including items left from
            ' another configuration type.
            If RailConfigurationItems.ContainsKey("Bullet") Then
                RailConfigurationItems("Bullet").CopyFromExisting(oBulletCircle)
            Else
                RailConfigurationItems.Clear() 'clear since this is the only thing that goes in the rail configuraiton
                RailConfigurationItems.Add("Bullet", oBulletCircle)
            End If
        End If

    End Sub
#End Region

#Region "Diamond Bullet Rail"
    ''' <summary>
    ''' Recalculates the diamond bullet configuration
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RecalculateDiamondBulletRailConfiguration()
        Dim oDiamondItem As AAdvacnedDrawingParametric = Nothing

        'get the circle or create a new one
        If RailConfigurationItems.ContainsKey("Diamond Bullet") Then
            oDiamondItem = RailConfigurationItems("Diamond Bullet")
        Else
            oDiamondItem = New SnRGlassPanelParametric
        End If

        oDiamondItem.Shape = ExtendedShapes.Diamond
        'set the height/width to fit into the shape bounds completely, with consideration to the face dimension if defined
        'to consider the face dimension, it will be subtracted from the height and with boundary taken into account
        If Width >= Height Then
            'match the height to the shape height
            oDiamondItem.Height = Height - (FaceDimension * 2)
            oDiamondItem.Width = oDiamondItem.Height
        Else
            'match the width to the shape width
            oDiamondItem.Width = Width - (FaceDimension * 2)
            oDiamondItem.Height = oDiamondItem.Width
        End If
        oDiamondItem.StartX = StartX + Width / 2 - oDiamondItem.Width / 2
        oDiamondItem.StartY = StartY + Height / 2 - oDiamondItem.Height / 2

        oDiamondItem.Recalculate()


        'set the object based on if its null or not
        If Not IsNothing(oDiamondItem) Then
            If RailConfigurationItems.ContainsKey("Diamond Bullet") Then
                RailConfigurationItems("Diamond Bullet").CopyFromExisting(oDiamondItem)
            Else
                RailConfigurationItems.Clear() 'clear since this is the only thing that goes in the rail configuraiton
                RailConfigurationItems.Add("Diamond Bullet", oDiamondItem)
            End If
        End If
    End Sub
#End Region

#Region "Double Scallop Rail"

    ''' <summary>
    ''' Recalculates the double-scallop rail configurations items and adds them to the glass rail
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RecalculateDoubleScallopRailConfiguration()
        ' New scallop objects are built on every pass for the ArchOutInvArchOut shape. They
        ' are then copied into any scallops already stored, so the stored instances are kept.
        Dim oLeftScallop As AAdvacnedDrawingParametric = Nothing
        Dim oRightScallop As AAdvacnedDrawingParametric = Nothing

        'get the shape of the rail
        Select Case Shape
            Case ExtendedShapes.ArchOutInvArchOut

                'build the left scallop
                oLeftScallop = New SnRGlassPanelParametric
                oLeftScallop.Shape = ExtendedShapes.NotSpecified

                Dim oC0 As New RadiusComponent(ComponentLocations.Head)
                ' The left arc is built down the left edge with the rail's Radius, and its
                ' start angle is lowered by a quarter turn before it is reversed.
                oC0.CalculateFromStartPointEndPointRadius(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), Radius)
                oC0.StartAngle -= Pi / 2    'push the startangle down
                'get the reverse
                oC0 = oC0.GenerateReverseLine()
                ' After the reverse, the radius is replaced by one less than half the rail
                ' width. For example, Width 40 gives 19.
                oC0.Radius = (Width / 2) - 1
                ' This line runs from the arc's end back to its start, closing the scallop
                ' along the left side.
                oLeftScallop.Components.Add(New LineComponent(oC0.EndPoint, oC0.StartPoint, ComponentLocations.LeftSide))
                oLeftScallop.Components.Add(oC0)
                oLeftScallop.Recalculate()


                'now build the rigtht scallop
                oRightScallop = New SnRGlassPanelParametric
                oRightScallop.Shape = ExtendedShapes.NotSpecified

                oC0 = New RadiusComponent(ComponentLocations.Head)
                ' The right arc runs up the right edge from bottom to top and gets no
                ' start-angle change before it is reversed.
                oC0.CalculateFromStartPointEndPointRadius(New PointD(StartX + Width, StartY + Height), New PointD(StartX + Width, StartY), Radius)
                'get the reverse
                oC0 = oC0.GenerateReverseLine()
                oC0.Radius = (Width / 2) - 1
                oRightScallop.Components.Add(New LineComponent(oC0.EndPoint, oC0.StartPoint, ComponentLocations.RightSide))
                oRightScallop.Components.Add(oC0)
                oRightScallop.Recalculate()
            Case Else
                ' Stored items are cleared when either scallop is present.
                If RailConfigurationItems.ContainsKey("Left Scallop") Or RailConfigurationItems.ContainsKey("Right Scallop") Then
                    'clear the scallops if they are present
                    RailConfigurationItems.Clear()
                End If
        End Select

        'set the objects based on if its null or not
        If Not IsNothing(oLeftScallop) Then
            If RailConfigurationItems.ContainsKey("Left Scallop") Then
                RailConfigurationItems("Left Scallop").CopyFromExisting(oLeftScallop)
            Else
                ' Stored entries are cleared before the scallop is added, so only scallops
                ' remain in the rail configuration.
                RailConfigurationItems.Clear()
                RailConfigurationItems.Add("Left Scallop", oLeftScallop)
            End If
        End If

        If Not IsNothing(oRightScallop) Then
            If RailConfigurationItems.ContainsKey("Right Scallop") Then
                RailConfigurationItems("Right Scallop").CopyFromExisting(oRightScallop)
            Else
                RailConfigurationItems.Add("Right Scallop", oRightScallop)
            End If
        End If
    End Sub
#End Region

    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oList As New Generic.List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        For Each itm As KeyValuePair(Of String, AAdvacnedDrawingParametric) In oRailConfigurationItems
            oList.Add(itm.Value)
            ' Recursive searches also include each insert's own children.
            If SearchRecursively Then oList.AddRange(itm.Value.GetChildADPs(SearchRecursively))
        Next

        Return oList.ToArray
    End Function
#End Region

#End Region
End Class

''' <summary>
''' A continuous intermediate rail that spans the whole door. Changes to it recalculate the
''' parent door system, and the rails in InheratingIntermediateRails take their Y information
''' from it.
''' </summary>
Public Class SnRContinuousIntermediateRailParametric
    Inherits SnRIntermediateRailParametric

#Region "Constructor"
    ''' <summary>
    ''' Creates a new instance of this panel
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        DrawingSettings.LayerName = "Continuous Intermediate Rail"
        ' 105 gives the continuous rail a different draw and selection order from the 110 used
        ' by a plain intermediate rail.
        DrawingSettings.LayerDrawOrder = 105
        DrawingSettings.SelectionOrder = 105

        CalculationSpecifications = New StileAndRailContinuousRailCalculationSpecifications(Me)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Copies an existing object in its entirety
    ''' </summary>
    ''' <param name="SourceObject">The object to copy</param>
    ''' <remarks></remarks>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As SnRContinuousIntermediateRailParametric)
        MyBase.CopyFromExisting(SourceObject)
        ' The door system is shared, not cloned. InheratingIntermediateRails is not copied, so
        ' a clone starts with an empty list.
        ParentDoorSystem = SourceObject.ParentDoorSystem
    End Sub

    ''' <summary>
    ''' Clones this object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As SnRContinuousIntermediateRailParametric
        Dim oClone As New SnRContinuousIntermediateRailParametric
        oClone.CopyFromExisting(Me)

        Return oClone
    End Function

    Public Overrides Sub Dispose()
        MyBase.Dispose()

        ParentDoorSystem = Nothing
        If Not IsNothing(oInheratingIntermediateRails) Then oInheratingIntermediateRails.Clear()
        ' After Dispose, InheratingIntermediateRails returns Nothing.
        oInheratingIntermediateRails = Nothing
    End Sub

    Private oParentDoorSystem As StileAndRailDoorSystem = Nothing
    ''' <summary>
    ''' Gets or sets the parent door system for this continuous rail
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParentDoorSystem() As StileAndRailDoorSystem
        Get
            Return oParentDoorSystem
        End Get
        Set(ByVal value As StileAndRailDoorSystem)
            oParentDoorSystem = value

            OnPropertyChanged("ParentDoorSystem")
        End Set
    End Property

    Private oInheratingIntermediateRails As New Generic.List(Of SnRIntermediateRailParametric)
    ''' <summary>
    ''' A list of rails that will inherit their Y information from this rail
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InheratingIntermediateRails() As Generic.List(Of SnRIntermediateRailParametric)
        Get
            Return oInheratingIntermediateRails
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRContinuousIntermediateRail
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType As SubUnitTypes
        Get
            Return SubUnitTypes.Continous_Intermediate_Rail
        End Get
    End Property

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        'tell my parent door system to recalculate as each change affects the whole door
        If RecalculationDirection <> RecalculationDirections.FromParent AndAlso Not IsNothing(ParentDoorSystem) Then
            ' The base Recalculate has already recalculated ParentParametric. This extra step
            ' skips FromParent so a recalculation started by the door system does not call
            ' back into it.
            ParentDoorSystem.Recalculate()
        End If
    End Sub

    Public Overloads Property CalculationSpecifications() As StileAndRailContinuousRailCalculationSpecifications
        Get
            ' CType throws if the base holds specifications of another type. The constructor
            ' always stores the continuous-rail type.
            Return CType(MyBase.CalculationSpecifications, StileAndRailContinuousRailCalculationSpecifications)
        End Get
        Set(ByVal value As StileAndRailContinuousRailCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

#End Region
End Class
