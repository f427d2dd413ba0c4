''' <summary>
''' Parametric drawing for one panel of a garage door, holding a link back to its door and a
''' relative share of the door's inner height. GarageDoorParametric sums the FillProportion values
''' of its panels, copies each panel's computed geometry in, and then calls Recalculate, which
''' pushes the result to the assigned window.
''' </summary>
Public Class GarageDoorPanelParametric
  Inherits AAdvacnedDrawingParametric

#Region " Class Level Variables "
  Private oParentDoor As GarageDoorParametric = Nothing
  ''' <summary>
  ''' A relative weight, not a fraction: the door divides it by the sum over all its panels, so 1.0
  ''' on every panel gives equal heights.
  ''' </summary>
  Private dFillProportion As Double = 1.0

#End Region

#Region " Constructors "

#End Region

#Region " Properties "
  Public Property ParentDoor As GarageDoorParametric
    Get
      Return oParentDoor
    End Get
    Set(value As GarageDoorParametric)
      If oParentDoor IsNot value Then
        oParentDoor = value
        OnPropertyChanged("ParentDoor")
      End If
    End Set
  End Property

  Public Property FillProportion As Double
    Get
      Return dFillProportion
    End Get
    Set(value As Double)
      If dFillProportion <> value Then
        dFillProportion = value
        OnPropertyChanged("FillProportion")
      End If
    End Set
  End Property
#End Region

#Region " Methods "
  Public Overloads Sub CopyFromExisting(ByVal SourceObject As GarageDoorPanelParametric)
    MyBase.CopyFromExisting(SourceObject)
    ' The base copy runs first and FillProportion is set afterwards, so a base copy cannot
    ' overwrite the weight.
    Me.FillProportion = SourceObject.FillProportion
  End Sub

  Public Function Clone() As GarageDoorPanelParametric
    Dim oRet As New GarageDoorPanelParametric
    oRet.CopyFromExisting(Me)
    Return oRet
  End Function

#End Region


  ''' <summary>
  ''' The base recalculation runs first so that UpdateWindow sees the new geometry; the sync request
  ''' is raised last.
  ''' </summary>
  Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric, RecalculationDirection As RecalculationDirections)
    MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    UpdateWindow(Me.AssignedWindow)
    OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
  End Sub
End Class
