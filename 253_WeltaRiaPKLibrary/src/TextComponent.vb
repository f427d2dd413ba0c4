' Represents a text label anchored at a single point, with its text, angle, size and colour, so it
' can take part in the IComponent geometry alongside line-type components. Instances are built
' from a point, a CompSegment, or the DrawText and DrawDimensionLine render primitives, and
' GeneratePrime turns the component back into a DrawText for drawing. Copy is the shared path for
' the cloning constructor, CloneComponent and GetTransformedComponent. Line-oriented interface
' members return Nothing, False or zero, or do nothing. The component also exports itself as a DXF
' TEXT entity and a XAML move command, and round-trips start point, location, text and colour
' through XML.
Imports ZALDETIA.ControlLibrary.SharedLibrary
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports WeltaRia
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Text
Imports ZALDETIA.CommonLibrary

Public Class TextComponent
    Inherits ASerializableADP
    Implements IComponent

#Region "Constructors"
    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Basic / minimum constructor.
    ''' This manditory constructor REQUIRES a start point and a component location in order for the component to be added into a Pipe or Pipeline component
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewComponentLocation As ComponentLocations)
        ' Each overload chains through the parameterless constructor, so the base class is
        ' initialised before any property is assigned.
        MyClass.new()
        Me.StartPoint = NewStartPoint
        Me.ComponentLocation = NewComponentLocation
    End Sub

    Public Sub New(ByVal SourceCompSeg As CompSegment)
        MyClass.new()
        ' The coordinates are copied into a new PointD, so later edits to this start point are not
        ' made through the segment's StartPoint object.
        Me.StartPoint = New PointD(SourceCompSeg.StartPoint.X, SourceCompSeg.StartPoint.Y)
        Me.ComponentLocation = LineComponent.GetComponentLocationFromCompSegOrientation(SourceCompSeg.Orientation)
    End Sub
    ''' <summary>
    ''' ComponentLocation is not set here, so it keeps the enum's default value until assigned.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewText As String, ByVal NewAngle As Integer, ByVal NewSize As Single)
        MyClass.new()
        Me.StartPoint = NewStartPoint
        Me.Text = NewText
        Me.Angle = NewAngle
        Me.Size = NewSize
    End Sub

    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewText As String, ByVal NewAngle As Integer, ByVal NewSize As Single, ByVal NewColor As Integer)
        MyClass.new()
        Me.StartPoint = NewStartPoint
        Me.Text = NewText
        Me.Angle = NewAngle
        Me.Size = NewSize
        ' NewColor is a packed ARGB integer; for example &HFFFF0000 (-65536) gives opaque red.
        Me.Color = System.Drawing.Color.FromArgb(NewColor)
    End Sub

    Public Sub New(ByVal SourceDrawText As DrawText)
        MyClass.new()
        ' The DrawText position is taken as the start point unchanged. GeneratePrime later
        ' subtracts Size on each axis, so a round trip through this constructor and GeneratePrime
        ' moves the text by -Size in X and Y.
        Me.StartPoint = New PointD(SourceDrawText.X1, SourceDrawText.Y1)
        Me.Text = SourceDrawText.TextToDraw
        Me.Angle = SourceDrawText.Angle
        Me.Size = SourceDrawText.Size
        Me.Color = SourceDrawText.FontColor
        Me.KeepColorWhenSelected = SourceDrawText.KeepColorWhenSelected
    End Sub

    Public Sub New(ByVal SourceDrawDimensionLine As DrawDimensionLine)
        MyClass.new()
        ' The start point is placed Size units lower on both axes than the dimension line's first
        ' end.
        Me.StartPoint = New PointD(SourceDrawDimensionLine.X1 - SourceDrawDimensionLine.Size, SourceDrawDimensionLine.Y1 - SourceDrawDimensionLine.Size)
        Me.Text = SourceDrawDimensionLine.DimensionText
        ' The angle is the direction from the first end to the second end, converted from radians
        ' to degrees and rounded by CInt. For example, (0,0) to (1,1) gives 45, and (0,0) to
        ' (-1,0) gives 180, so the range is -180 to 180.
        Me.Angle = CInt(Math.Atan2(SourceDrawDimensionLine.Y2 - SourceDrawDimensionLine.Y1, SourceDrawDimensionLine.X2 - SourceDrawDimensionLine.X1) * 180 / Math.PI)
        Me.Size = SourceDrawDimensionLine.Size
        Me.Color = SourceDrawDimensionLine.FontColor
    End Sub

    ''' <summary>
    ''' Basic cloning constructor.
    ''' </summary>
    ''' <param name="SourceItem">Source TextComponent to copy element data from.</param>
    Public Sub New(ByVal SourceItem As TextComponent)
        MyClass.new()
        ' The source is a TextComponent, so Copy takes its Text branch and copies every value
        ' field.
        Copy(SourceItem)
    End Sub

#End Region

    Private strID As String = String.Empty
    ''' <summary>
    ''' Font face handed to the DrawText built by GeneratePrime; Copy carries it over, but it is not
    ''' part of the XML serialization.
    ''' </summary>
    Public DefaultPrimeFace As String = "Courier New"
    ''' <summary>
    ''' Passed as the style argument of the generated DrawText.
    ''' </summary>
    Public DefaultPrimeStyle As Integer = 0
    ''' <summary>
    ''' Passed through to the generated DrawText and copied by Copy; it defaults to True.
    ''' </summary>
    Public Property KeepColorWhenSelected As Boolean = True

#Region "IComponent"
    Private oComponentLocation As ComponentLocations
    Public Property ComponentLocation() As ComponentLocations Implements IComponent.ComponentLocation
        Get
            Return oComponentLocation
        End Get
        Set(ByVal value As ComponentLocations)
            oComponentLocation = value
        End Set
    End Property

    Public ReadOnly Property ComponentType() As ComponentTypes Implements IComponent.ComponentType
        Get
            Return (ComponentTypes.Text)
        End Get
    End Property

    ''' <summary>
    ''' Set not supported - NotSupportedException will be thrown.
    ''' </summary>
    Public Property EndPoint() As PointD Implements IComponent.EndPoint
        Get
            ' A text has only an anchor point, so callers asking for an end point get Nothing.
            Return Nothing
        End Get
        Set(ByVal value As PointD)
            Throw New NotSupportedException("TextComponent does not support setting EndPoint")
        End Set
    End Property

    <Obsolete("Not used for TextComponent")> _
    Public Sub FlipHorizontally(ByVal ReferencePoint As PointD) Implements IComponent.FlipHorizontally
        'throw no exception - permit caller to just ignore action.
    End Sub

    <Obsolete("Not used for TextComponent")> _
    Public Sub FlipVertically(ByVal ReferencePoint As PointD) Implements IComponent.FlipVertically
        'throw no exception - permit caller to just ignore action.
    End Sub

    Public Function GenerateGeneralPrimeList() As ADrawItems() Implements IComponent.GenerateGeneralPrimeList
        ' The array holds exactly one primitive (upper bound 0).
        Dim ListofPrimes(0) As ADrawItems
        ListofPrimes(0) = GeneratePrime()
        Return (ListofPrimes)
    End Function

    Public Function GeneratePrime() As DrawText
        ' The DrawText is positioned Size units lower on both axes than the start point, and Size
        ' is also used as its text size.
        GeneratePrime = New DrawText(StartPoint.X - Size, StartPoint.Y - Size, Size, Color, Text, DefaultPrimeFace, 0, DefaultPrimeStyle)
        GeneratePrime.ScaleSize = True
        GeneratePrime.RotateAtCorner = False
        GeneratePrime.Angle = Angle
        ' Rotated text is shifted a further Size to the left. For example, start (5,5) with Size
        ' 0.1 and Angle 90 gives X1 = 4.8 and Y1 = 4.9.
        If GeneratePrime.Angle <> 0 Then GeneratePrime.X1 -= Size
        GeneratePrime.KeepColorWhenSelected = KeepColorWhenSelected
    End Function

    Public Function GenerateSegment() As ISegment Implements IComponent.GenerateSegment
        Return Nothing
    End Function

    ''' <summary>
    ''' The list always contains exactly one point, the start point.
    ''' </summary>
    Public Function GetAllPoints() As System.Collections.Generic.List(Of PointD) Implements IComponent.GetAllPoints
        GetAllPoints = New List(Of PointD)
        GetAllPoints.Add(StartPoint)
    End Function

    Public Function GetFacing() As FacingTypes Implements IComponent.GetFacing
        Return FacingTypes.Point
    End Function

    <Obsolete("Not used for TextComponent")> _
    Public Function GetIntersectionPoints(ByVal CompairComponent As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        Return Nothing
    End Function

    <Obsolete("Not used for TextComponent")> _
    Public Function GetIntersectionPoints(ByVal CompairComponents() As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        Return Nothing
    End Function

    Public Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As LineComponent Implements IComponent.GetPerpendicularNormalComponent
        Return Nothing
    End Function

    Public Function GetTransformedComponent(ByVal ConversionMatrix As Matrix) As IComponent Implements IComponent.GetTransformedComponent
        GetTransformedComponent = Me.GetTransformedComponent(ConversionMatrix, False)
    End Function

    ''' <summary>
    ''' Only the start point is mapped through the matrix; angle, size and text are copied
    ''' unchanged, and FlipMatrix has no effect on the result.
    ''' </summary>
    Public Function GetTransformedComponent(ByVal ConversionMatrix As Matrix, ByVal FlipMatrix As Boolean) As IComponent Implements IComponent.GetTransformedComponent
        Dim PointArray() As PointF
        ' The copy constructor makes a separate instance, so the original component is left
        ' untouched.
        GetTransformedComponent = New TextComponent(Me)
        ReDim PointArray(0)
        ' Matrix.TransformPoints works on single-precision PointF, so the transformed start point
        ' goes through single precision.
        PointArray(0) = StartPoint.GeneratePointF
        ConversionMatrix.TransformPoints(PointArray)
        CType(GetTransformedComponent, TextComponent).StartPoint = New PointD(PointArray(0))

    End Function

#End Region
    Public Property ID() As String Implements IComponent.ID
        Get
            Return strID
        End Get
        Set(ByVal Value As String)
            strID = Value
        End Set
    End Property

    Private strText As String = String.Empty
    ''' <summary>
    ''' Text
    ''' </summary>
    Public Property Text() As String
        Get
            Return strText
        End Get
        Set(ByVal value As String)
            strText = value
        End Set
    End Property

    Private iAngle As Integer = 0
    ''' <summary>
    ''' Angle
    ''' </summary>
    Public Property Angle() As Integer
        Get
            Return iAngle
        End Get
        Set(ByVal value As Integer)
            iAngle = value
        End Set
    End Property

    Private sSize As Single = 0.1F
    ''' <summary>
    ''' Size
    ''' </summary>
    Public Property Size() As Single
        Get
            Return sSize
        End Get
        Set(ByVal value As Single)
            sSize = value
        End Set
    End Property

    Private oColor As System.Drawing.Color = Drawing.Color.White
    ''' <summary>
    ''' Color
    ''' </summary>
    Public Property Color() As System.Drawing.Color
        Get
            Return oColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            oColor = value
        End Set
    End Property

    <Obsolete("Not used for TextComponent")> _
    Public Function IsPointOnLine(ByVal SourcePoint As PointD) As Boolean Implements IComponent.IsPointOnLine
        Return False
    End Function

    Public ReadOnly Property Length() As Double Implements IComponent.Length
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property MidPoint() As PointD Implements IComponent.MidPoint
        Get
            Return Nothing
        End Get
    End Property

    <Obsolete("Not used for TextComponent")> _
    Public Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double) Implements IComponent.Rotate
    End Sub

    Private oStartPoint As PointD
    Public Property StartPoint() As PointD Implements IComponent.StartPoint
        Get
            Return oStartPoint
        End Get
        Set(ByVal value As PointD)
            oStartPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Translate does nothing. The start point changes only through the StartPoint setter,
    ''' UpdateStartPoint, Copy or LoadSerialization.
    ''' </summary>
    Public Sub Translate(ByVal Referencepoint As PointD, ByVal DestinationPoint As PointD) Implements IComponent.Translate
    End Sub

    Public Function Copy(ByVal SourceComponent As IComponent) As Boolean Implements IComponent.Copy
        ' ID and ComponentLocation are taken from any component. The text fields are copied, and
        ' True returned, only when the source reports ComponentTypes.Text. Such a source must be a
        ' TextComponent, or the cast below throws InvalidCastException.
        Copy = False
        ID = SourceComponent.ID
        Me.ComponentLocation = SourceComponent.ComponentLocation
        If SourceComponent.ComponentType = ComponentTypes.Text Then
            With CType(SourceComponent, TextComponent)
                DefaultPrimeFace = .DefaultPrimeFace
                DefaultPrimeStyle = .DefaultPrimeStyle
                StartPoint = .StartPoint
                Text = .Text
                Angle = .Angle
                Size = .Size
                Color = .Color
                KeepColorWhenSelected = .KeepColorWhenSelected
            End With
            Copy = True
        End If
    End Function

    Public Function CloneComponent() As IComponent Implements IComponent.CloneComponent
        CloneComponent = New TextComponent(Me)
    End Function

    Public Function UpdateStartPoint(ByVal NewPoint As PointD) As Boolean Implements IComponent.UpdateStartPoint
        StartPoint = NewPoint
        ' Any point is accepted, so the result is always True.
        UpdateStartPoint = True
    End Function

    <Obsolete("Not used for TextComponent")> _
    Public Function UpdateEndPoint(ByVal NewPont As PointD) As Boolean Implements IComponent.UpdateEndPoint
        Return False
    End Function

    Public Function GetDXFPathString(ByVal LayerName As String) As String Implements IComponent.GetDXFPathString
        ' The colour is converted to the string written under group code 62.
        Dim sColor As String = MyUtility.Color2ACI(Me.Color)
        Dim sDXFSTring As String
        ' DXF group codes: 0 starts the TEXT entity, the 100 codes are subclass markers, 8 is the
        ' layer and 62 the colour number. Each code and value sits on its own CRLF-terminated
        ' line.
        sDXFSTring = String.Format(" 0{0}TEXT{0}100{0}AcDbEntity{0} 8{0}{1}{0} 62{0}{2}{0}100{0}AcDbText{0}", vbCrLf, LayerName, sColor)
        ' Codes 10 and 20 hold the insertion X and Y, 50 the rotation in degrees, 40 the text
        ' height and 1 the string. Invariant culture keeps '.' as the decimal separator. For
        ' example, start (1.5,2), Angle 0, Size 0.1 and Text "A" give " 10",1.5," 20",2," 50",0,"
        ' 40",0.1," 1","A".
        sDXFSTring &= String.Concat(" 10", vbCrLf, _
                              StartPoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf, " 20", vbCrLf, _
                            StartPoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf, " 50", vbCrLf, _
                             Angle.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf, " 40", vbCrLf, _
                        Size.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf, " 1", vbCrLf, _
                        Text.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Return sDXFSTring
    End Function

    Public Function GetXAMLPathString() As String Implements IComponent.GetXAMLPathString
        ' Y is negated because XAML's Y axis grows downward, and three decimals are kept. For
        ' example, (2,3.5) yields "M 2.000,-3.500 ".
        Return "M " & StartPoint.X.ToString("F3", System.Globalization.CultureInfo.InvariantCulture) & "," & (StartPoint.Y * -1).ToString("F3", System.Globalization.CultureInfo.InvariantCulture) & " "
    End Function

    Public Function ComponentsMatch(ByVal oCompareComponent As IComponent) As Boolean Implements IComponent.ComponentsMatch
        ComponentsMatch = False
        ' A match requires the very same instance; two separate texts with equal values do not
        ' match.
        If Not Me Is Nothing AndAlso Not oCompareComponent Is Nothing AndAlso oCompareComponent.ComponentType = ComponentTypes.Text AndAlso Object.ReferenceEquals(Me, oCompareComponent) Then
            ComponentsMatch = True
        End If
    End Function

#Region "ISerializableADP Overloads"
    ''' <summary>
    ''' Only the start point, component location, text and colour are written, and neither flag
    ''' changes the output.
    ''' </summary>
    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        Dim oResult As New System.Text.StringBuilder
        Dim oTargetSettings As XmlWriterSettings = ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings

        Dim oOut As XmlWriter = XmlWriter.Create(oResult, oTargetSettings)
        oOut.WriteStartElement("TextComponent")
        oOut.WriteStartElement("StartPoint")
        ' Written with the invariant culture so that ParsePointD in LoadSerialization reads it
        ' back the same way on any machine.
        oOut.WriteAttributeString("Value", SharedLibrary.DrawingHelpers.PointDToString(Me.oStartPoint, System.Globalization.CultureInfo.InvariantCulture))
        oOut.WriteEndElement()
        oOut.WriteStartElement("ComponentLocation")
        ' The enum is stored as its integer value.
        oOut.WriteAttributeString("Value", CInt(Me.oComponentLocation).ToString())
        oOut.WriteEndElement()
        oOut.WriteStartElement("Text")
        oOut.WriteAttributeString("Value", Me.strText)
        oOut.WriteEndElement()
        oOut.WriteStartElement("Color")
        ' The colour is stored as a signed ARGB integer; for example, the default White is written
        ' as -1.
        oOut.WriteAttributeString("Value", Me.oColor.ToArgb.ToString)
        oOut.WriteEndElement()
        oOut.WriteEndElement()

        oOut.Flush()
        ' Closing the writer completes its output in the StringBuilder before the string is taken.
        oOut.Close()
        Return oResult.ToString()
    End Function

    Public Overrides Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String
        Dim oDocument As New XmlDocument
        ' LoadXml throws on malformed XML before anything is loaded.
        oDocument.LoadXml(ADPSerialization)
        Return Me.LoadSerialization(oDocument.DocumentElement, CheckPKUpdate)
    End Function

    Public Overrides Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String
        ' The result is always an empty string.
        Dim sResult As String = ""

        ' A root with any other name loads nothing and raises no error.
        If ADPNode.Name = "TextComponent" Then
            For Each oChildNode As XmlNode In ADPNode.ChildNodes
                Dim sBuffer As String = ""
                ' A child without a Value attribute leaves the buffer empty. For ComponentLocation
                ' and Color, converting the empty string to Int32 throws InvalidCastException.
                If Not IsNothing(oChildNode.Attributes("Value")) Then
                    sBuffer = oChildNode.Attributes("Value").Value
                End If

                ' Unknown child names are ignored, and fields with no matching child keep their
                ' current values.
                Select Case oChildNode.Name
                    Case "StartPoint"
                        Me.oStartPoint = SharedLibrary.DrawingHelpers.ParsePointD(sBuffer, System.Globalization.CultureInfo.InvariantCulture)
                    Case "ComponentLocation"
                        ' The integer is cast straight to the enum, so the value is not
                        ' range-checked.
                        Me.oComponentLocation = CType(sBuffer, Int32)
                    Case "Text"
                        Me.strText = sBuffer
                    Case "Color"
                        Me.oColor = System.Drawing.Color.FromArgb(CType(sBuffer, Int32))
                End Select
            Next
        End If

        Return sResult
    End Function
#End Region

End Class
