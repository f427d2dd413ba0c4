' Decides whether a changed property on this drawing parametric has drifted from the item it is
' assigned to (a window, windowset or mull) and so needs syncing. It also offers a shorthand that
' regenerates components from the current shape. IsSyncRequiredForOther first hands the decision
' to an overridable hook. Only if the hook leaves it open does the method compare geometry with a
' 0.001 tolerance and compare shape, facing and sub-unit name by plain inequality. For mulls
' inside a grid manager, it also checks the sizing method of the column or row that holds the
' item. Property names or assigned types with no matching case fall through to False.
#Region "Imports"

Imports WeltaRia.ClassLibrary
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports WeltaRia.RenderControl
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Interface

#End Region

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements INotifyPropertyChanged, IAdvancedDrawingParametric

#Region "INotifyPropertyChanged"

        ''' <summary>
        ''' Returns True as soon as one check for the given property finds a difference.
        ''' PropertyName must match a case exactly, including the spaces in "Hold Width" and "Hold
        ''' Height", or the result is False.
        ''' </summary>
        Protected Overridable Function IsSyncRequiredForOther(PropertyName As String, TargetOther As Object) As Boolean

            Dim overriderMadeDecision As Boolean = False
            Dim result As Boolean = False

            ' The hook may set overriderMadeDecision and result. If the flag is True after the
            ' call, result is returned as is and every built-in check below is skipped.
            OnDeterminingSyncingRequiredForOther(PropertyName, TargetOther, overriderMadeDecision, result)

            If overriderMadeDecision = True Then
                Return result
            End If

            'Geometry
            Select Case PropertyName
                Case "StartX"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            ' Coordinates count as different only when they differ by more than
                            ' 0.001. For example, StartX 10.0005 against 10.0 is treated as in
                            ' sync, while 10.002 against 10.0 returns True.
                            If Math.Abs(Me.StartX - AssignedWindow.StartX) > 0.001 Then Return True
                        Case ADPAssignedItemTypes.Windowset
                            If Math.Abs(Me.StartX - AssignedWindowset.StartX) > 0.001 Then Return True
                        Case ADPAssignedItemTypes.Mull
                            If Math.Abs(Me.StartX - AssignedMull.StartX) > 0.001 Then Return True
                    End Select
                Case "StartY"
                    Select Case Me.AssignedType
                        Case ADPAssignedItemTypes.Window
                            If Math.Abs(Me.StartY - AssignedWindow.StartY) > 0.001 Then Return True
                        Case ADPAssignedItemTypes.Windowset
                            If Math.Abs(Me.StartY - AssignedWindowset.StartY) > 0.001 Then Return True
                        Case ADPAssignedItemTypes.Mull
                            If Math.Abs(Me.StartY - AssignedMull.StartY) > 0.001 Then Return True
                    End Select
                ' Width and Height are compared only for mulls, so a width or height change on a
                ' window or windowset never returns True here.
                Case "Width"

                    Select Case AssignedType
                        Case ADPAssignedItemTypes.Mull
                            If Math.Abs(Me.Width - AssignedMull.Width) > 0.001 Then
                                Return True
                            End If
                    End Select

                Case "Height"

                    Select Case AssignedType
                        Case ADPAssignedItemTypes.Mull
                            If Math.Abs(Me.Height - AssignedMull.Height) > 0.001 Then
                                Return True
                            End If
                    End Select

                ' Shape and Facing use exact inequality with no tolerance, and only windows and
                ' windowsets are compared; a mull never returns True for these.
                Case "Shape"

                    Select Case AssignedType
                        Case ADPAssignedItemTypes.Window
                            If Me.Shape <> AssignedWindow.Shape Then
                                Return True
                            End If
                        Case ADPAssignedItemTypes.Windowset
                            If Me.Shape <> AssignedWindowset.Shape Then Return True
                    End Select
                Case "Facing"

                    Select Case AssignedType
                        Case ADPAssignedItemTypes.Window
                            If Me.Facing <> AssignedWindow.Facing Then Return True
                        Case ADPAssignedItemTypes.Windowset
                            If Me.Facing <> AssignedWindowset.Facing Then
                                Return True
                            End If
                    End Select

                Case "SubUnitName"

                    ' This compares against AssignedWindow whatever AssignedType is, using the
                    ' name kept in SubUnitCreationAttributes on this side.
                    If AssignedWindow.SubUnitName <> Me.SubUnitCreationAttributes.SubUnitName Then
                        Return True
                    End If

                ' A held width counts only for a vertical mull whose parent is a grid manager.
                ' True is returned when the mull's column uses any sizing method other than
                ' Absolute.
                Case "Hold Width"

                    Select Case AssignedType

                        Case ADPAssignedItemTypes.Mull
                            If AssignedMull.MullOrientation = MullOrientations.Vertical Then
                                If Not ParentADP Is Nothing Then
                                    If ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                                        ' The cast happens only after ADPManagerType has reported
                                        ' a grid manager. If the grid cannot place this item,
                                        ' GetADPPosition gives ADPGridPosition.Empty and no sync
                                        ' is reported.
                                        Dim parentGrid As AADPGridManager = ParentADP
                                        If Not parentGrid Is Nothing Then
                                            Dim pos = parentGrid.GetADPPosition(Me)
                                            If pos <> ADPGridPosition.Empty Then
                                                ' pos.Column indexes ColumnDefinitions directly, so
                                                ' it must be a valid column index for this grid.
                                                If (parentGrid.ColumnDefinitions(pos.Column).SizingMethod <> ADPGridManagerColumnSizingMethods.Absolute) Then
                                                    Return True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                    End Select


                ' This mirrors Hold Width for a horizontal mull, reading the row definition at the
                ' item's row instead of the column definition.
                Case "Hold Height"
                    Select Case AssignedType

                        Case ADPAssignedItemTypes.Mull
                            If AssignedMull.MullOrientation = MullOrientations.Horizontal Then
                                If Not ParentADP Is Nothing Then
                                    If ParentADP.ADPManagerType = ADPManagerTypes.GridManager Then
                                        Dim parentGrid As AADPGridManager = ParentADP
                                        If Not parentGrid Is Nothing Then
                                            Dim pos = parentGrid.GetADPPosition(Me)
                                            If pos <> ADPGridPosition.Empty Then
                                                If (parentGrid.RowDefinitions(pos.Row).SizingMethod <> ADPGridManagerRowSizingMethods.Absolute) Then
                                                    Return True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                    End Select
            End Select

            ' Reached when the property matched no case or none of its checks found a difference.
            Return False
        End Function


#End Region


#Region "Constructors"

#End Region

#Region "Public Properties"

#End Region

#Region "Public Methods"

        ''' <summary>
        '''     This function initiates the process of generating components using the default method of the child ADP.
        ''' </summary>
        ''' <remarks>
        ''' <para>
        '''     If you create your own custom shapes, you need to make sure you implement the 
        '''     OnGenerateComponentForShape function to be able to recognize your new shape(s).
        ''' </para>
        ''' </remarks>
        ''' <history>
        '''     2/10/2009    Updated to account for new regeneration condition function.
        ''' </history>
        Public Overloads Function GenerateComponentsFromShape() As Boolean
            ' Passes the current Shape to the overload that takes a shape and returns its Boolean
            ' result unchanged.
            Return GenerateComponentsFromShape(Shape)
        End Function

#End Region

    End Class
