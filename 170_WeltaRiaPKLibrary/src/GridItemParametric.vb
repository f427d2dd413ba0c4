' Represents one cell of a GridLayoutParametric container. It records the row and column it sits
' in plus hold and fill flags, with each change raising a property notification, and it
' republishes recalculations of its content as GridItemRecalculated so the grid can react.
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.CodeDom.Compiler
Imports ZALDETIA.SharedLibrary
Imports ZALDETIA.SharedLibrary.MathHelpers
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.Controls.RenderControl
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.WindowClassLibrary.ControlHelpers
Imports WeltaRia

Public Class GridItemParametric : Inherits ContainerParametric

#Region " Fields "

    Private iRow As Integer = 0
    Private iColumn As Integer = 0
    Private bHoldWidth As Boolean = False
    Private bHoldHeight As Boolean = False
    Private bFillChild As Boolean = False
#End Region 'Fields

#Region " Constructors "

    ''' <summary>
    ''' Stores the grid as the parent; ParentGridLayout relies on this value being a
    ''' GridLayoutParametric.
    ''' </summary>
    Public Sub New(ByVal SourceParentGridLayout As GridLayoutParametric)
        Me.ParentParametric = SourceParentGridLayout

    End Sub
#End Region 'Constructors

#Region " Properties "
    Public Property Row() As Integer
        Get
            Return iRow
        End Get
        Set(ByVal value As Integer)
            iRow = value
            OnPropertyChanged("Row")
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return iColumn
        End Get
        Set(ByVal value As Integer)
            iColumn = value
            OnPropertyChanged("Column")
        End Set
    End Property

    Public Property HoldWidth() As Boolean
        Get
            Return bHoldWidth
        End Get
        Set(ByVal value As Boolean)
            bHoldWidth = value
            OnPropertyChanged("HoldWidth")
        End Set
    End Property

    Public Property HoldHeight() As Boolean
        Get
            Return bHoldHeight
        End Get
        Set(ByVal value As Boolean)
            bHoldHeight = value
            OnPropertyChanged("HoldHeight")
        End Set
    End Property

    Public Property FillChild() As Boolean
        Get
            Return bFillChild
        End Get
        Set(ByVal value As Boolean)
            bFillChild = value
            OnPropertyChanged("FillChild")
        End Set
    End Property

    ''' <summary>
    ''' DirectCast throws if the parent has been replaced by an object of another type, while a
    ''' Nothing parent yields Nothing.
    ''' </summary>
    Public ReadOnly Property ParentGridLayout() As GridLayoutParametric
        Get
            Return DirectCast(Me.ParentParametric, GridLayoutParametric)
        End Get
    End Property
#End Region 'Properties

#Region " Methods "

    ''' <summary>
    ''' Result of GetIntersectionObject between this item and its parent grid.
    ''' </summary>
    Public Function GetCombinedParametric() As AAdvacnedDrawingParametric
        Return Me.GetIntersectionObject(Me.ParentGridLayout)
    End Function

    Public Overrides ReadOnly Property ContainerType() As ContainerParametricTypes
        Get
            Return ContainerParametricTypes.GridItem
        End Get
    End Property

    ''' <summary>
    ''' The base handling runs first, so listeners of GridItemRecalculated see the item after its
    ''' container processing. The event carries an empty EventArgs, so handlers must read the
    ''' sender.
    ''' </summary>
    Protected Overrides Sub OnChildRecalculated(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.RecalculatedEventArgs)
        MyBase.OnChildRecalculated(sender, e)
        RaiseEvent GridItemRecalculated(Me, New EventArgs)
    End Sub

#End Region 'Methods

#Region " Events "

    Public Event GridItemRecalculated(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region 'Events

End Class 'GridItemParametric
