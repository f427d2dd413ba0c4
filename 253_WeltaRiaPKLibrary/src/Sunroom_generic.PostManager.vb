' Manages a single sunroom post, which is backed by a mull that this manager owns and keeps linked
' back to itself. The orientation constructor creates that mull. Initial setup is handed to a
' library function, and recalculation reshapes the mull into a slope when the post is a right
' triangle. AddMullsToWindowGroup puts the post's mulls into a window group and into its first
' mull window group.
Imports ZALDETIA.Interface
Imports WeltaRia
Imports DorroTo.RenderControl
Imports System.Drawing

Public Class SunroomPostManager : Inherits ASunroomGridManager

#Region "New"
    Public Sub New()
        MyBase.New()

        ' Syncing is enabled by default (users can disable it - we'll restore the value when synchronizing)
        Me.SyncingEnabled = True

        Me.FillStyle = Primes.PrimeFill.Solid
    End Sub

    ''' <summary>
    ''' Setting the mull's ADP to this manager makes the mull and the manager reference each other.
    ''' </summary>
    Public Sub New(ByVal orientation As MullOrientations)
        Me.New()

        ' Create the default vertical mull
        Me.AssignedMull = New Mull()
        Me.AssignedMull.MullOrientation = orientation
        Me.AssignedMull.MullType = MullTypes.Standard
        Me.AssignedMull.ADP = Me

    End Sub
#End Region

#Region " Initialize "
    Public Sub Initialize(ByVal library As MIREVELLibrary, ByRef parentADP As ASunroomGridManager)


        ' Setup does nothing when no library is given. Otherwise this manager and its parent are
        ' passed as the arguments to the library's setup function.
        If Not library Is Nothing Then library.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "InitializeSunroomPost", New Object() {Me, parentADP})


    End Sub
#End Region

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SunroomPostManager
        End Get
    End Property

    Protected Overrides Sub EUEFManagerRecalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric, RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' The slope is applied only when all three dimensions are positive, and Height and
        ' ShortSide are converted to Single first. For any other shape the mull keeps its current
        ' shape.
        If Me.Shape = ExtendedShapes.ExtendedRightTriangle AndAlso Me.Width > 0 AndAlso Me.Height > 0 AndAlso Me.ShortSide > 0 Then
            Dim mullSlope As New Mull.Slope(Convert.ToSingle(Me.Height), Convert.ToSingle(Me.ShortSide), Me.Facing)
            Me.AssignedMull.SetShape(mullSlope)
        End If

        SyncToAssigned()
    End Sub

    Public Sub AddMullsToWindowGroup(windowGroup As AWindowGroup)
        If Not windowGroup Is Nothing Then
            Dim currentMull As Mull
            ' Without cells, only this manager's own mull is added. With cells, the mull of each
            ' cell is added instead.
            If Me.Cells Is Nothing Then

                currentMull = Me.AssignedMull

                If Not currentMull Is Nothing Then windowGroup.mulls.AddUnique(currentMull)
            Else
                For r As Integer = 0 To Me.RowCount - 1
                    For c As Integer = 0 To Me.ColumnCount - 1

                        currentMull = Me.Cells(r, c).AssignedMull

                        If Not currentMull Is Nothing Then windowGroup.mulls.AddUnique(currentMull)

                    Next
                Next
            End If

            ' The window group must already have at least one mull window group, because index 0
            ' is read without a count check.
            Dim mullWindowGroup As AMullWindowGroup = windowGroup.mullWindowGroups(0)

            If Not mullWindowGroup Is Nothing Then
                mullWindowGroup.Mulls.AddRangeUnique(windowGroup.mulls)
            End If
        End If
    End Sub

End Class
