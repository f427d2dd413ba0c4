' Recalculates an EUEF parametric and routes recalculation between it and its parent ADP, based on
' RecalculationMethod and on the direction the request came from. Recalculate is the entry point.
' It calls EUEFManagerRecalculate to run the base recalculation, then may forward the request
' upward with itself as the last source and FromChild as the direction. When Shape is
' NotSpecified, EUEFManagerRecalculate compares the size before and after the base pass. If the
' size changed, it swaps Components for scaled versions and recalculates once more.
' EUEFManagedFromParentPreRecalculate only sets HoldSize, and only for requests that did not come
' from the parent.
Imports System.ComponentModel
Public MustInherit Class AEUEFParametric : Inherits AAdvacnedDrawingParametric

#Region "Variables"


#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()

    End Sub

#End Region

#Region "Properties"


#End Region

#Region "Functions"
    ''' <summary>
    ''' This function manages the recalculating of the EUEF object.
    ''' </summary>
    ''' <param name="RecalculationSource"></param>
    ''' <param name="LastRecalculationSource"></param>
    ''' <param name="RecalculationDirection"></param>
    Protected Overridable Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' Only objects with no specified shape get component rescaling; any other Shape goes
        ' straight to the base recalculation in the Else branch.
        If Shape = ExtendedShapes.NotSpecified Then
            Dim dOrigWidth As Double = Me.Width
            Dim dOrigHeight As Double = Me.Height
            Dim oSizedComponents() As IComponent = Nothing
            ' The size is captured before this first pass so that the pass's effect on Width and
            ' Height can be measured.
            MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

            ' Differences of 0.001 or less count as no change. The factors passed are old size
            ' over new size, so a width going from 100 to 200 gives 0.5, and an axis that did not
            ' change gets 1.
            If Math.Abs(Width - dOrigWidth) > 0.001 And Math.Abs(Height - dOrigHeight) > 0.001 Then
                oSizedComponents = GetScaledComponents(dOrigWidth / Me.Width, dOrigHeight / Me.Height)
            ElseIf Math.Abs(Me.Width - dOrigWidth) > 0.001 Then
                oSizedComponents = GetScaledComponents(dOrigWidth / Me.Width, 1)
            ElseIf Math.Abs(Me.Height - dOrigHeight) > 0.001 Then
                oSizedComponents = GetScaledComponents(1, dOrigHeight / Me.Height)
            End If

            ' Nothing here means neither dimension changed, so Components is left alone and no
            ' second pass runs.
            If Not oSizedComponents Is Nothing Then
                Components.Clear()
                For Each oComp As IComponent In oSizedComponents
                    Components.Add(oComp)
                Next

                ' A second base pass runs so that the result reflects the replaced components.
                MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
            End If

        Else
            MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    ''' <summary>
    ''' This function is manages the processing of a recalculate from the parent.
    ''' </summary>
    ''' <param name="RecalculationSource"></param>
    ''' <param name="LastRecalculationSource"></param>
    ''' <param name="RecalculationDirection"></param>
    Protected Overridable Sub EUEFManagedFromParentPreRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' A FromParent request leaves HoldSize as it is; only requests from this object or from a
        ' child set it.
        Select Case RecalculationDirection
            Case RecalculationDirections.FromCurrent, RecalculationDirections.FromChild
                HoldSize = True
        End Select
    End Sub

    ''' <summary>
    ''' Controls the recalculating of the EUEF object.
    ''' </summary>
    ''' <param name="RecalculationSource">The original ADP that initiated the recalculate.</param>
    ''' <param name="LastRecalculationSource">The ADP from which this ADP received a recalculate.</param>
    ''' <param name="RecalculationDirection">Identifies how this ADP is supposed to be recalculated.</param>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        Select Case RecalculationMethod
            Case RecalculationMethods.Standard
                EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

                ' Passing Me as the last source tells the parent which child sent the request.
                ' Skipping FromParent requests stops the call from going back up to the parent
                ' that sent it.
                If RecalculationDirection <> RecalculationDirections.FromParent Then
                    If Not ParentADP Is Nothing Then
                        ParentADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
                    End If
                End If

            ' In this mode the object does its own work only for FromParent requests. A request
            ' from anywhere else is only handed to the parent, and only when the parent's
            ' IsValidToRecalculate is true.
            Case RecalculationMethods.FromParent

                If RecalculationDirection <> RecalculationDirections.FromParent Then
                    If Not ParentADP Is Nothing Then
                        If ParentADP.IsValidToRecalculate Then
                            ParentADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
                        End If
                    End If
                Else
                    EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
                End If

            ' No code runs for this method, so the object neither recalculates nor notifies its
            ' parent, whatever the direction.
            Case RecalculationMethods.FromChild
                'IGNORE CHILDREN

        End Select

    End Sub
#End Region


End Class
