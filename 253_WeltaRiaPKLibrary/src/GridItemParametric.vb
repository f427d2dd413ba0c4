''' <summary>
''' Grid cell that holds a child drawing, tracks its row and column in the parent layout, and raises
''' GridItemRecalculated whenever a child recalculates.
''' </summary>
Public Class GridItemParametric
    Inherits ContainerParametric

    ''' <summary>
    ''' Event handler for GridItemRecalculated event. Occurs anytime that this Grid Item gets Recalcualted.
    ''' </summary>
    Public Event GridItemRecalculated(sender As Object, e As EventArgs)

#Region "Private Members"

    Private iRow As Integer = 0
    Private iColumn As Integer = 0
    Private bHoldWidth As Boolean = False
    Private bHoldHeight As Boolean = False
    Private bFillChild As Boolean = False

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The parent layout is stored as the generic ParentParametric, which is what ParentGridLayout
    ''' reads back.
    ''' </summary>
    Public Sub New(ByVal SourceParentGridLayout As GridLayoutParametric)
        ParentParametric = SourceParentGridLayout
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the Row of this Grid Item
    ''' </summary>
    Public Property Row() As Integer
        Get
            Return iRow
        End Get
        Set(ByVal iValue As Integer)
            ' No range check and no equality test, so negative indexes are accepted and
            ' PropertyChanged fires even when the value is unchanged.
            iRow = iValue
            OnPropertyChanged("Row")
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Column of this Grid Item
    ''' </summary>
    Public Property Column() As Integer
        Get
            Return iColumn
        End Get
        Set(ByVal iValue As Integer)
            iColumn = iValue
            OnPropertyChanged("Column")
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if this Grid Item's frame size should remain constant horizontally given a fixed outer size
    ''' </summary>
    Public Property HoldWidth() As Boolean
        Get
            Return bHoldWidth
        End Get
        Set(ByVal bValue As Boolean)
            bHoldWidth = bValue
            OnPropertyChanged("HoldWidth")
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if this Grid Item's frame size should remain constant vertically given a fixed outer size
    ''' </summary>
    Public Property HoldHeight() As Boolean
        Get
            Return bHoldHeight
        End Get
        Set(ByVal bValue As Boolean)
            bHoldHeight = bValue
            OnPropertyChanged("HoldHeight")
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the child object of this Grid Item should be automatically expanded to fill the new size of the Grid Item
    ''' </summary>
    Public Property FillChild() As Boolean
        Get
            Return bFillChild
        End Get
        Set(ByVal bValue As Boolean)
            bFillChild = bValue
            OnPropertyChanged("FillChild")
        End Set
    End Property

    ''' <summary>
    ''' Gets this GridItem's Parent Grid Layout Parametric
    ''' </summary>
    Public ReadOnly Property ParentGridLayout() As GridLayoutParametric
        Get
            Return ParentParametric
        End Get
    End Property

    ''' <summary>
    ''' Gets the Intersection Parametric Object associated with this Grid Item
    ''' </summary>
    Public Function GetCombinedParametric() As AAdvacnedDrawingParametric
        ' The intersection lookup is scoped to this item's own parent layout.
        Return GetIntersectionObject(ParentGridLayout)
    End Function

#End Region

#Region "Container Overridable Properties"

    Public Overrides ReadOnly Property ContainerType() As ContainerParametricTypes
        Get
            Return ContainerParametricTypes.GridItem
        End Get
    End Property

#End Region

#Region "Container Overridable Functions"

    Protected Overrides Sub OnChildRecalculated(sender As Object, e As AAdvacnedDrawingParametric.RecalculatedEventArgs)
        ' The base handling runs first, so GridItemRecalculated subscribers see the item after the
        ' base class has processed the child change.
        MyBase.OnChildRecalculated(sender, e)
        RaiseEvent GridItemRecalculated(Me, New EventArgs)
    End Sub

#End Region

End Class
