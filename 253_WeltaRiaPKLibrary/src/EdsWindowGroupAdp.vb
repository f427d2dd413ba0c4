Imports WeltaRia.Interface
Imports ZALDETIA.ClassLibrary
Imports System.Drawing.Drawing2D

''' <summary>
''' Overridden to ensure proper default settings
''' </summary>
''' <remarks></remarks>
Public Class EdsWindowGroupAdp
    Inherits WindowGroupADPGroupManager

    'DoorWindowGroups are always GrowSize
    Public Sub New()
        MyBase.New()
        ' Every instance starts as GrowSize, with ManageSizing off and syncing on.
        SizingMethod = ADPGroupSizingMethods.GrowSize
        ManageSizing = False
        SyncingEnabled = True

        'Always allow the shape to be reset by the recalculate process
        Me.AutoCalculateShape = True

        'DoorWindowGroups are always Rectangular
        Me.Shape = ExtendedShapes.Rectangle

    End Sub


    ''' <summary>
    ''' Overridden to return an empty serialization string
    ''' </summary>
    ''' <param name="ForStandard"></param>
    ''' <param name="ForHashCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' Both the standard form and the hash-code form are empty, so every group serializes
        ' to the same value whatever its content.
        Return String.Empty
    End Function

End Class
