Imports System.Text.RegularExpressions

''' <summary>
''' this class is used by both the entryehadsilladvacned drawing and the gable advanced drawings.  It basically implements all the code required to draw the different faces (it is like a rectangular frame), and to drop the appropriate drawing inserts
''' </summary>
Friend Class SurroundAdornerCalculationSpecification
  Inherits ACalculationSpecification

#Region "Surround offset pattern"

    Public Property SurroundParameterType As String = String.Empty    

    Private Const BaseOffsetPattern As String = "(Sill|(?:Left |Right )?Side|Head)"
    Private Const SurroundOffsetFormat As String = "^{1} {0} Offset$"
    ''' <summary>
    ''' Unlike the offset format, this has no end anchor, so names with extra trailing text also
    ''' match. The fill, joinery and drawing formats behave the same way.
    ''' </summary>
    Private Const SurroundFaceThicknessFormat As String = "^{1} {0} Thickness"
    Private Const SurroundFillFormat As String = "^{1} {0} Fill Color"

    Private ReadOnly Property SurroundOffsetPattern As String
        Get
            ' With the default empty type, the pattern becomes "^ (Sill|...) Offset$" and only
            ' matches names that begin with a space.
            Return String.Format(SurroundOffsetFormat, BaseOffsetPattern, SurroundParameterType)
        End Get
    End Property

    Private ReadOnly Property SurroundThicknessPattern As String
        Get
            Return String.Format(SurroundFaceThicknessFormat, BaseOffsetPattern, SurroundParameterType)
        End Get
    End Property

    Private ReadOnly Property SurroundFillPattern As String
        Get
            Return String.Format(SurroundFillFormat, BaseOffsetPattern, SurroundParameterType)
        End Get
    End Property
#End Region

#Region "Joinery"
    Private Const JoineryPattern As String = "(Rectangle Head|Rectangle Sill)"
    Private Const SurroundJoineryFormat As String = "^{1} {0} Joinery"

    Private ReadOnly Property SurroundJoineryPattern As String
        Get
            Return String.Format(SurroundJoineryFormat, JoineryPattern, SurroundParameterType)
        End Get
    End Property

    Protected m_RectangleHeadJoinery As ConstructionType
    Public Property RectangleHeadJoinery() As ConstructionType
        Get
            Return m_RectangleHeadJoinery
        End Get
        Set(ByVal value As ConstructionType)
            m_RectangleHeadJoinery = value
        End Set
    End Property

    Protected m_RectangleSillJoinery As ConstructionType
    Public Property RectangleSillJoinery() As ConstructionType
        Get
            Return m_RectangleSillJoinery
        End Get
        Set(ByVal value As ConstructionType)
            m_RectangleSillJoinery = value
        End Set
    End Property
#End Region

#Region "Other settings - Drawing enabled etc"
    Private Const StringDrawingPattern As String = "(Drawing Enabled)"
    Private Const StringDrawingFormat As String = "^{1} {0}"
    Private ReadOnly Property StringDrawingParamPattern() As String
        Get
            Return String.Format(StringDrawingFormat, StringDrawingPattern, SurroundParameterType)
        End Get
    End Property
    Public Property SurroundDrawingEnabled As Boolean = False
#End Region

    Friend Overridable Sub FillOffsetsFromParameters(params As ParametricParameterList)
        ' Every pattern embeds SurroundParameterType, so it must be set before this runs. The
        ' filling constructor sets it first.
        FillOffsetsFromParameters(Offsets, params, SurroundOffsetPattern)
        FillOffsetsFromParameters(FaceThickness, params, SurroundThicknessPattern)
        FillColorsFromParameters(params, SurroundFillPattern)
        FillJoineryFromParameters(params, SurroundJoineryPattern)
        FillOtherSettingsFromParameters(params, StringDrawingParamPattern)
    End Sub

    Protected Overridable Sub FillOffsetsFromParameters(offsets As OffsetSettings, params As ParametricParameterList, matchPattern As String)
        With GetApplicableParameters(params, matchPattern)
            ' SingleOrDefault throws if two parameters give the same side name, and gives 0 when
            ' none match. A "Side" value fills both sides that have no value of their own.
            Dim dSideOffset As Double = (From ofp In .Where(Function(ofp) ofp.Item1 = "Side") Select CDbl(ofp.Item2.FloatValue)).SingleOrDefault
            offsets.LeftSideOffset = (From ofp In .Where(Function(ofp) ofp.Item1 = "Left Side") Select CDbl(ofp.Item2.FloatValue)).DefaultIfEmpty(dSideOffset).SingleOrDefault
            offsets.RightSideOffset = (From ofp In .Where(Function(ofp) ofp.Item1 = "Right Side") Select CDbl(ofp.Item2.FloatValue)).DefaultIfEmpty(dSideOffset).SingleOrDefault
            offsets.TopOffset = (From ofp In .Where(Function(ofp) ofp.Item1 = "Head") Select CDbl(ofp.Item2.FloatValue)).SingleOrDefault
            offsets.BottomOffset = (From ofp In .Where(Function(ofp) ofp.Item1 = "Sill") Select CDbl(ofp.Item2.FloatValue)).SingleOrDefault
        End With
    End Sub

    Protected Overridable Sub FillColorsFromParameters(params As ParametricParameterList, matchPattern As String)
        With GetApplicableParameters(params, matchPattern)
            ' A side with no matching parameter gets an empty string rather than Nothing. Two
            ' matches for one side throw.
            Dim sSideFill As String = (From ofp In .Where(Function(ofp) ofp.Item1 = "Side") Select ofp.Item2.StringValue).DefaultIfEmpty(String.Empty).SingleOrDefault
            SideColors.LeftFill = (From ofp In .Where(Function(ofp) ofp.Item1 = "Left Side") Select ofp.Item2.StringValue).DefaultIfEmpty(sSideFill).SingleOrDefault
            SideColors.RightFill = (From ofp In .Where(Function(ofp) ofp.Item1 = "Right Side") Select ofp.Item2.StringValue).DefaultIfEmpty(sSideFill).SingleOrDefault
            SideColors.HeadFill = (From ofp In .Where(Function(ofp) ofp.Item1 = "Head") Select ofp.Item2.StringValue).DefaultIfEmpty(String.Empty).SingleOrDefault
            SideColors.SillFill = (From ofp In .Where(Function(ofp) ofp.Item1 = "Sill") Select ofp.Item2.StringValue).DefaultIfEmpty(String.Empty).SingleOrDefault
        End With
    End Sub

    Protected Overridable Sub FillJoineryFromParameters(params As ParametricParameterList, matchPattern As String)
        With GetApplicableParameters(params, matchPattern)
            ' Defaulting to the current value's own text means a missing parameter parses back to
            ' the existing joinery. A text that does not parse sets the enum's zero value, because
            ' TryParse writes its default on failure. This overload is case-sensitive.
            Dim rhjstr As String = (From ofp In .Where(Function(ofp) ofp.Item1 = "Rectangle Head") Select ofp.Item2.StringValue).DefaultIfEmpty(RectangleHeadJoinery.ToString).SingleOrDefault
            [Enum].TryParse(Of ConstructionType)(rhjstr, RectangleHeadJoinery)

            Dim rsjstr As String = (From ofp In .Where(Function(ofp) ofp.Item1 = "Rectangle Sill") Select ofp.Item2.StringValue).DefaultIfEmpty(RectangleSillJoinery.ToString).SingleOrDefault
            [Enum].TryParse(Of ConstructionType)(rsjstr, RectangleSillJoinery)
        End With
    End Sub

    Protected Overridable Sub FillOtherSettingsFromParameters(params As ParametricParameterList, matchPattern As String)
        With GetApplicableParameters(params, matchPattern)
            ' A missing parameter keeps the current flag. Text other than "true" or "false" (case
            ' ignored) sets it to False.
            Dim dermask As String = (From ofp In .Where(Function(ofp) ofp.Item1 = "Drawing Enabled") Select ofp.Item2.StringValue).DefaultIfEmpty(SurroundDrawingEnabled.ToString).SingleOrDefault
            Boolean.TryParse(dermask, SurroundDrawingEnabled)
        End With
    End Sub

    Private Function GetApplicableParameters(params As ParametricParameterList, matchPattern As String) As List(Of Tuple(Of String, ParametricParameter))
        Dim matches As Match = Nothing
        Dim results As New List(Of Tuple(Of String, ParametricParameter))(5)

        For Each p As ParametricParameter In params
            ' SurroundParameterType is placed into the pattern as raw regex text, so characters
            ' such as "." or "(" in it act as regex syntax. Group 1 is the side name: with type
            ' "Trim", "Trim Left Side Offset" yields "Left Side". A plain "Trim Side Offset"
            ' yields "Side", which fills both sides when no left or right value is given.
            matches = Regex.Match(p.Name, matchPattern)
            If matches.Success Then
                results.Add(New Tuple(Of String, ParametricParameter)(matches.Groups(1).Value, p))
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' The offsets for each side of the surround based on weheter it is a head, sill or side.  When the configuration has a right and left surround, then the right and left name is extra descriptive (ie "Left Side Offset"), however, both right and left are filled the same with the still value
    ''' </summary>
    Public Property Offsets As OffsetSettings
    ''' <summary>
    ''' The thickness of the face (inside or outside frame) for each side of the surround based on weheter it is a head, sill or side.  When the configuration has a right and left surround, then the right and left name is extra descriptive (ie "Left Side Thickness"), however, both right and left are filled the same with the still value
    ''' </summary>
    Public Property FaceThickness As OffsetSettings

    Public Class SurroundSideColors
        Public Property HeadFill As String
        Public Property LeftFill As String
        Public Property RightFill As String
        Public Property SillFill As String

        Public Sub New()
            HeadFill = String.Empty
            LeftFill = String.Empty
            RightFill = String.Empty
            SillFill = String.Empty
        End Sub

        Public Sub New(color As String)
            HeadFill = color
            LeftFill = color
            RightFill = color
            SillFill = color
        End Sub

        Public Sub New(colors As SurroundSideColors)
            HeadFill = colors.HeadFill
            LeftFill = colors.LeftFill
            RightFill = colors.RightFill
            SillFill = colors.SillFill
        End Sub

        ''' <summary>
        ''' This overloads Object.Equals without overriding it, so Object.Equals and collections
        ''' still use reference equality. It throws if colors is Nothing.
        ''' </summary>
        Public Overloads Function Equals(colors As SurroundSideColors) As Boolean
            Return ToString = colors.ToString
        End Function

        Public Overrides Function ToString() As String
            ' The brackets keep the four fields apart. Without them, "a," + "b" and "a" + ",b"
            ' would produce the same text.
            Return String.Format("[{0}],[{1}],[{2}],[{3}]", LeftFill, RightFill, HeadFill, SillFill)
        End Function

    End Class
    Public Property SideColors As SurroundSideColors

    Public Sub New(assignedADP As AAdvacnedDrawingParametric)
        MyBase.New(assignedADP)
        ' These must exist before any fill, because the fill methods write into them rather than
        ' replacing them.
        Offsets = New OffsetSettings
        FaceThickness = New OffsetSettings
        SideColors = New SurroundSideColors
        RectangleHeadJoinery = ConstructionType.None
        RectangleSillJoinery = ConstructionType.None
        SurroundDrawingEnabled = False
    End Sub

    Public Sub New(assignedADP As AAdvacnedDrawingParametric, surroundType As String)
        Me.New(assignedADP)
        SurroundParameterType = surroundType
    End Sub

    Public Sub New(assignedAdp As AAdvacnedDrawingParametric, params As ParametricParameterList, surroundType As String)
        Me.New(assignedAdp, surroundType)
        FillOffsetsFromParameters(params)
    End Sub

    ''' <summary>
    ''' Offsets and thicknesses are compared within the tolerance, but colours, the drawing flag and
    ''' joinery must match exactly. It throws if settings is Nothing.
    ''' </summary>
    Public Function EqualWithinTolerance(settings As SurroundAdornerCalculationSpecification, tolerance As Double) As Boolean
        If Not Offsets.EqualWithinTolerance(settings.Offsets, tolerance) OrElse _
            Not FaceThickness.EqualWithinTolerance(settings.FaceThickness, tolerance) OrElse _
            Not SideColors.Equals(settings.SideColors) OrElse _
            Not SurroundDrawingEnabled = settings.SurroundDrawingEnabled OrElse
            Not RectangleHeadJoinery = settings.RectangleHeadJoinery OrElse
            Not RectangleSillJoinery = settings.RectangleSillJoinery Then
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub CopyFromExisting(sourceSpecs As ACalculationSpecification)
        MyBase.CopyFromExisting(sourceSpecs)
        ' For a source of another type, only the base settings are copied.
        Dim msas As SurroundAdornerCalculationSpecification = TryCast(sourceSpecs, SurroundAdornerCalculationSpecification)
        If Not msas Is Nothing Then
            SurroundDrawingEnabled = msas.SurroundDrawingEnabled
            ' Clones and a new colour object stop the two specifications from sharing mutable
            ' settings.
            Me.Offsets = msas.Offsets.Clone
            Me.FaceThickness = msas.FaceThickness.Clone
            Me.SideColors = New SurroundSideColors(msas.SideColors)
            Me.RectangleHeadJoinery = msas.RectangleHeadJoinery
            Me.RectangleSillJoinery = msas.RectangleSillJoinery
        End If
    End Sub

End Class

''' <summary>
''' One edge of the surround, filled with the colour of its side. Corner locations take the head or
''' sill colour.
''' </summary>
Friend Class SurroundEdge
  Inherits GeneralShapeParametric

  Public Property Location As ComponentLocations

  Public Sub New(surround As SurroundAdorner, location As ComponentLocations)
    MyBase.New(surround)
    Me.Location = location
    ' Locations not listed here leave the fill colour unchanged.
    Select Case Me.Location
      Case ComponentLocations.LeftSide
        DrawingSettings.RegionFillColor = SharedLibrary.GetColor(surround.CalculationSpecifications.SideColors.LeftFill)
      Case ComponentLocations.RightSide
        DrawingSettings.RegionFillColor = SharedLibrary.GetColor(surround.CalculationSpecifications.SideColors.RightFill)
      Case ComponentLocations.LeftHead, ComponentLocations.Head, ComponentLocations.RightHead
        DrawingSettings.RegionFillColor = SharedLibrary.GetColor(surround.CalculationSpecifications.SideColors.HeadFill)
      Case ComponentLocations.LeftSill, ComponentLocations.Sill, ComponentLocations.RightSill
        DrawingSettings.RegionFillColor = SharedLibrary.GetColor(surround.CalculationSpecifications.SideColors.SillFill)
    End Select
    ' The edge takes its layer and draw order from its surround, so both are drawn together.
    DrawingSettings.LayerName = surround.DrawingSettings.LayerName
    DrawingSettings.LayerDrawOrder = surround.DrawingSettings.LayerDrawOrder
    DrawingSettings.OverrideRegionFillColor = True
  End Sub

End Class
