''' <summary>
''' A concrete parametric shape defined by start point, facing, width, height, shape, and head
''' length, short side and radius values. It can be built empty, or from a window, a windowset,
''' another parametric or another general shape. Every constructor first runs the parameterless one,
''' so CalculationSpecifications exists before any property is set. Breakout drawing works on a
''' translated copy, so the original keeps its position. Its inside and outside components are the
''' shape itself.
''' </summary>
Public Class GeneralShapeParametric
    Inherits AAdvacnedDrawingParametric

#Region "Constructors"

    Public Sub New()
        ' A new specifications object is built for each instance and bound to it.
        CalculationSpecifications = New StandardCalculationSpecifications(Me)
    End Sub
    ''' <summary>
    ''' Position, size and facing come straight from the window, and Shape comes from WindowType.
    ''' Each of the three frame values is read only when the window's Dimensions returns an item for
    ''' its name; otherwise it keeps the value set by the parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal SourceWindow As AWindow)
        ''This should only be used for importing window dimensions as properties
        Me.New()

        Me.StartX = SourceWindow.StartX
        Me.StartY = SourceWindow.StartY
        Me.Facing = SourceWindow.Facing
        Me.Width = SourceWindow.Width
        Me.Height = SourceWindow.Height

        Me.Shape = SourceWindow.WindowType

        If Not IsNothing(SourceWindow.Dimensions.Item("Frame Head Length")) Then HeadLength = SourceWindow.Dimensions.Item("Frame Head Length").Value
        If Not IsNothing(SourceWindow.Dimensions.Item("Frame Short Side")) Then ShortSide = SourceWindow.Dimensions.Item("Frame Short Side").Value
        If Not IsNothing(SourceWindow.Dimensions.Item("Frame Radius")) Then Radius = SourceWindow.Dimensions.Item("Frame Radius").Value

    End Sub
    Public Sub New(ByVal SourceWindowset As AWindowset, ByVal LoadFromTipToTipDimensions As Boolean)
        Me.New()

        ' Because And evaluates both sides, GetTipToTipType runs even when
        ' LoadFromTipToTipDimensions is False. The tip-to-tip dimensions are used only when the
        ' flag is True and that type is non-zero.
        If LoadFromTipToTipDimensions And SharedLibrary.GetTipToTipType(SourceWindowset) <> 0 Then
            ''Get the StartX StartY Width and Height from the Tip To Tip Dimensions

            StartX = SourceWindowset.Dimensions.GetDimensionValue("TipToTip StartX")
            StartY = SourceWindowset.Dimensions.GetDimensionValue("TipToTip StartY")
            Width = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Width")
            Height = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Height")
            Facing = SourceWindowset.Facing

            Shape = SourceWindowset.Shape

            ' For these three values, the value the shape already holds is passed as the second
            ' argument of GetDimensionValue.
            ShortSide = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Short Side", ShortSide)
            HeadLength = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Head Lenght", HeadLength)
            Radius = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Radius", Radius)

        Else

            ''Just use the same as overall
            StartX = SourceWindowset.StartX
            StartY = SourceWindowset.StartY
            Facing = SourceWindowset.Facing
            Width = SourceWindowset.Width
            Height = SourceWindowset.Height

            Shape = SourceWindowset.Shape

            ' This branch uses the same presence check as the window constructor, but looks up the
            ' Overall Frame dimension names.
            If Not IsNothing(SourceWindowset.Dimensions.Item("Overall Frame Head Length")) Then HeadLength = SourceWindowset.Dimensions.Item("Overall Frame Head Length").Value
            If Not IsNothing(SourceWindowset.Dimensions.Item("Overall Frame Short Side")) Then ShortSide = SourceWindowset.Dimensions.Item("Overall Frame Short Side").Value
            If Not IsNothing(SourceWindowset.Dimensions.Item("Overall Frame Radius")) Then Radius = SourceWindowset.Dimensions.Item("Overall Frame Radius").Value

        End If
    End Sub
    ''' <summary>
    ''' Components is copied into a new list, so adding or removing items here leaves the source's
    ''' list unchanged. The component objects themselves are shared.
    ''' </summary>
    Public Sub New(ByVal SourceADP As IAdvancedDrawingParametric)
        Me.New()

        StartX = SourceADP.StartX
        StartY = SourceADP.StartY
        Facing = SourceADP.Facing

        Width = SourceADP.Width
        Height = SourceADP.Height

        HeadLength = SourceADP.HeadLength
        ShortSide = SourceADP.ShortSide
        Radius = SourceADP.Radius

        Shape = SourceADP.Shape

        Components = New List(Of IComponent)(SourceADP.Components)

    End Sub
    ''' <summary>
    ''' The cast selects the interface constructor instead of this one. FillStyle and a fresh
    ''' Components list are then set on top of it.
    ''' </summary>
    Public Sub New(ByVal SourceGeneralShape As GeneralShapeParametric)
        Me.New(CType(SourceGeneralShape, IAdvancedDrawingParametric))

        FillStyle = SourceGeneralShape.FillStyle
        Components = New List(Of IComponent)(SourceGeneralShape.Components)

    End Sub

#End Region

#Region "Extended Properties"

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.GeneralShape
        End Get
    End Property

#End Region

#Region "Draw Functions"

    ''' <summary>
    ''' Provides an overrideable function that handles the direct break out of the shape in a stack.
    ''' </summary>
    ''' <param name="XLocation"></param>
    ''' <param name="YLocation"></param>
    ''' <param name="DrawReporting"></param>
    ''' <param name="ReportingSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        ' Only the copy is translated, from its own start point to the requested location.
        ' XLocation and YLocation are not changed for the caller, and no existing layer list is
        ' passed to DrawMeLayers.
        Dim oADP As New GeneralShapeParametric       ''Create a new one so we don't move the main object
        oADP.CopyFromExisting(Me)
        oADP.Translate(New PointD(oADP.StartX, oADP.StartY), New PointD(XLocation, YLocation))
        Return oADP.DrawMeLayers(Nothing)
    End Function

#End Region

#Region "Functions"

    ''' <summary>
    ''' The getter returns this shape, and the setter copies the given shape's properties onto it
    ''' instead of replacing it. StandardFrameParametric overrides this to expose a separate inside
    ''' frame.
    ''' </summary>
    Public Overridable Overloads Property InsideComponent() As GeneralShapeParametric
        Get
            Return Me
        End Get
        Set(ByVal value As GeneralShapeParametric)
            CopyFromExisting(value)
        End Set
    End Property

    Public Overridable Overloads Property OutsideComponent() As GeneralShapeParametric
        Get
            Return Me
        End Get
        Set(ByVal value As GeneralShapeParametric)
            CopyFromExisting(value)
        End Set
    End Property

    ''' <summary>
    ''' The class has no fields of its own, so the whole copy is done by the base class.
    ''' </summary>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As GeneralShapeParametric)
        MyBase.CopyFromExisting(SourceObject)

    End Sub

    ''' <summary>
    ''' Clone is Shadows, so the copy made depends on the declared type of the reference it is
    ''' called through.
    ''' </summary>
    Public Shadows Function Clone() As GeneralShapeParametric
        Clone = New GeneralShapeParametric
        Clone.CopyFromExisting(Me)

    End Function

#End Region

End Class
