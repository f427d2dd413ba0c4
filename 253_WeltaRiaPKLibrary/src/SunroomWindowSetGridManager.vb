' Builds a one-row grid that mirrors a sunroom windowset from left to right, so each window and
' the mull on its right side become a column. Initialize fills the cells and pulls values from the
' assigned objects. It then marks the manager's width or height as Fixed when every cell in that
' direction is Fixed. Later dimension syncs and recalculations repeat that check, and a
' recalculation also pushes each cell's values back to its assigned object.
Imports Interfaces = ZALDETIA.Interface
Imports PKs = WeltaRia.PKLibrary
Imports WeltaRia

Public Class SunroomWindowSetGridManager : Inherits ASunroomGridManager
    Public Sub New()
        MyBase.New()

        '' Syncing is enabled by default (users can disable it - we'll restore the value when synchronizing)
        Me.SyncingEnabled = True
    End Sub

#Region "Overrides"
    Public Overrides Sub Initialize()
        If Me.AssignedWindowset Is Nothing Then Return


        ' Columns are collected in visual order: each window, then its right mull when that mull
        ' has a parametric. For example, windows A and B, where only A has a right mull, give [A,
        ' mullA, B] and so ColumnCount 3.
        Dim target As New List(Of AAdvacnedDrawingParametric)

        Dim currentMull As Mull

        For Each window As AWindow In Me.AssignedWindowset.Windows
            Dim windowParametric As SunroomWindow = window.ADP
            If Not windowParametric Is Nothing Then
                target.Add(windowParametric)

                currentMull = windowParametric.AssignedWindow.RightMull

                If Not currentMull Is Nothing AndAlso Not currentMull.ADP Is Nothing Then

                    target.Add(currentMull.ADP)


                End If
            End If

        Next

        ' The grid always has exactly one row in this manager, so the row checks below only ever
        ' look at a single cell.
        Me.RowCount = 1
        Me.ColumnCount = target.Count

        For i As Integer = 0 To target.Count - 1
            Me.SetCellADP(0, i, target(i))
        Next

        ' This runs only after every cell is assigned, so the sizing checks that follow see the
        ' synced cell values.
        Me.SyncFromAssigned()

        ' Set Default Measurement Sizing Method
        If Me.AreAllColumnsFixedWidth Then Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
        If Me.AreAllRowsFixedHeight Then Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
    End Sub

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SunroomWindowset
        End Get
    End Property

    ''' <summary>
    ''' Child sizing changes are always refused here, and the output list is left untouched.
    ''' </summary>
    Public Overrides Function AllowChildSizingMethodChange(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, output As List(Of AAdvacnedDrawingParametric)) As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Only row 0 is inspected, which is enough because Initialize builds a single row. An empty
    ''' grid or a Nothing Cells array yields False rather than True, so an empty windowset never
    ''' gets marked Fixed.
    ''' </summary>
    Public Function AreAllColumnsFixedWidth() As Boolean
        If Me.ColumnCount > 0 AndAlso (Not Me.Cells Is Nothing) Then
            Dim result As Boolean = True
            For i As Integer = 0 To Me.ColumnCount - 1
                If Not Me.Cells(0, i).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.Fixed Then
                    result = False
                    Exit For
                End If
            Next

            Return result
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each row is tested through its column-0 cell. An empty grid or a Nothing Cells array yields
    ''' False.
    ''' </summary>
    Public Function AreAllRowsFixedHeight() As Boolean
        If Me.RowCount > 0 AndAlso (Not Me.Cells Is Nothing) Then
            Dim result As Boolean = True
            For i As Integer = 0 To Me.RowCount - 1
                If Not Me.Cells(i, 0).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.Fixed Then
                    result = False
                    Exit For
                End If
            Next

            Return result
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' After the base sync, the manager's own sizing method is worked out again from its cells.
    ''' Unlike Initialize, this can also set it back to Standard when any cell is not Fixed.
    ''' Property names other than Width and Height leave the sizing method unchanged.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedDimension(PropertyName As String, TargetDimension As Dimension)
        MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)
        Select Case PropertyName
            Case "Width"
                If Me.AreAllColumnsFixedWidth Then
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
                Else
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Standard, MeasurementSizingMethodReasons.None)
                End If
            Case "Height"
                If Me.AreAllRowsFixedHeight Then
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
                Else
                    Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Standard, MeasurementSizingMethodReasons.None)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Width is only ever promoted to Fixed here and is never reset to Standard. After that, every
    ''' cell writes its values back to the object it mirrors, so the recalculated sizes reach the
    ''' actual windows and mulls.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric, RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Me.AreAllColumnsFixedWidth Then
            Me.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
        End If

        For r As Integer = 0 To Me.RowCount - 1
            For c As Integer = 0 To Me.ColumnCount - 1
                Me.Cells(r, c).SyncToAssigned()
            Next
        Next

    End Sub
#End Region

End Class
