' Stores a mull's orientation and uses it to decide whether the "Hold Width" or "Hold Height"
' sizing method must be synced from the assigned mull's windows. It also writes the orientation to
' the custom XML serialization and reads it back. For "Hold Width" on a horizontal mull, or "Hold
' Height" on a vertical one, IsSyncRequiredForOther and SyncFromAssignedOther both derive a sizing
' method with the same private helper and compare it with the stored measurement info. Every other
' property or orientation falls through to the base class.
Option Explicit On
Option Strict On

Imports System.Xml
Imports ZALDETIA.CommonLibrary

''' <summary>
''' Represents the base system mull ADP
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AMullADP
    Inherits AEUEFParametric


#Region " Fields "

    ''' <summary>
    ''' Backing field for MullOrientation; it holds the enum's default until it is set or loaded
    ''' from XML.
    ''' </summary>
    Private m_eOrientation As MullOrientations

#End Region

#Region " Properties "
    ''' <summary>
    ''' Gets or sets the MullOrientation of the system mull ADP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MullOrientation() As MullOrientations
        Get
            Return m_eOrientation
        End Get
        Set(ByVal Value As MullOrientations)
            ' Only a real change raises PropertyChanged, so loading the same orientation again
            ' from XML fires no notification.
            If Me.m_eOrientation <> Value Then
                m_eOrientation = Value
                OnPropertyChanged("MullOrientation")
            End If
        End Set
    End Property
#End Region

#Region " Base Class Method Overrides "
    ''' <summary>
    ''' Destermines if the PropertyName is Sync compatible
    ''' </summary>
    ''' <param name="PropertyName">String PropertyName</param>
    ''' <param name="TargetOther">Target Other Object</param>
    ''' <returns>Boolean indicating if the PropertyName is Sync Compatible</returns>
    ''' <remarks></remarks>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case "Hold Width"
                ' Hold Width only matters for a horizontal mull with an assigned mull; otherwise
                ' the Select ends and the base class decides.
                If MullOrientation = MullOrientations.Horizontal And Not AssignedMull Is Nothing Then
                    Dim nSizing As MeasurementSizingMethods = GetHMullHoldWidth()
                    If IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) Then
                        Dim oMI As IMeasurementInfo = GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                        ' A sync is required only when the stored width sizing method differs from
                        ' the one derived from the neighbouring windows.
                        Return Not oMI.SizingMethod = nSizing
                    Else
                        ' With no width measurement info stored, the current method is taken to be
                        ' Standard, so only a derived Fixed or Proportional requires a sync.
                        Return Not nSizing = MeasurementSizingMethods.Standard
                    End If
                End If
            Case "Hold Height"
                ' Mirror of the Hold Width case for vertical mulls, using height and the left and
                ' right windows.
                If MullOrientation = MullOrientations.Vertical And Not AssignedMull Is Nothing Then
                    Dim nSizing As MeasurementSizingMethods = GetVMullHoldHeight()
                    If IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) Then
                        Dim oMI As IMeasurementInfo = GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                        Return Not oMI.SizingMethod = nSizing
                    Else
                        Return Not nSizing = MeasurementSizingMethods.Standard
                    End If
                End If
        End Select
        Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
    End Function

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            Case "Hold Width"
                If MullOrientation = MullOrientations.Horizontal And Not AssignedMull Is Nothing Then
                    Dim nSizing As MeasurementSizingMethods = GetHMullHoldWidth()
                    Dim bSet As Boolean = True
                    If IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) Then
                        Dim oMI As IMeasurementInfo = GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                        bSet = oMI.SizingMethod <> nSizing
                    End If
                    ' When the stored method already matches, SetMeasurementInfo is not called, so
                    ' an unchanged value triggers no update.
                    If Not bSet Then Exit Sub
                    SetMeasurementInfo(ExtendedMeasurementTypes.Width, AMeasurementInfo.GetMeasurementInfo(nSizing, False))
                    ' Returning here keeps the base sync from also handling Hold Width for a
                    ' horizontal mull once it has been set.
                    Exit Sub 'This is to remove the update issue that exists
                End If
            Case "Hold Height"
                If MullOrientation = MullOrientations.Vertical And Not AssignedMull Is Nothing Then
                    Dim nSizing As MeasurementSizingMethods = GetVMullHoldHeight()
                    Dim bSet As Boolean = True
                    If IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) Then
                        Dim oMI As IMeasurementInfo = GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                        bSet = oMI.SizingMethod <> nSizing
                    End If
                    ' Same matching test as for width; a height that is already in sync is left
                    ' alone.
                    If Not bSet Then Exit Sub
                    SetMeasurementInfo(ExtendedMeasurementTypes.Height, AMeasurementInfo.GetMeasurementInfo(nSizing, False))
                    Exit Sub 'This is to remove the update issue that exists
                End If
        End Select
        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
    End Sub
#End Region

#Region " Protected Helper Methods "
    ''' <summary>
    ''' Helper method for the sizing logic used by the hold width linking
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHMullHoldWidth() As MeasurementSizingMethods
        ' Checks the top side of the assigned mull, then the bottom. A side counts only when it
        ' has exactly one window whose width equals the mull width to five decimals. Fixed on
        ' either side returns at once, and Proportional is kept unless a later Fixed overrides it;
        ' otherwise the result is Standard. Example: a top window answering "Yes - Proportional"
        ' and a bottom window answering "Yes - Fixed" gives Fixed.
        Dim nReturn As MeasurementSizingMethods = MeasurementSizingMethods.Standard
        If Not AssignedMull Is Nothing Then
            If AssignedMull.TopWindows.Count = 1 Then
                Dim oWindow As AWindow = TryCast(AssignedMull.TopWindows.Item(0), AWindow)
                If EqualWithinFiveDecimals(AssignedMull.Width, oWindow.Width) Then
                    ' A missing dimension or an unanswered question leaves the result as it
                    ' stands.
                    Dim oDimension As Dimension = oWindow.Dimensions.Item("Hold Width")
                    If Not oDimension Is Nothing AndAlso Not oDimension.CurrentAnswer Is Nothing Then
                        If oDimension.CurrentAnswer.BackendName = "Yes - Fixed" Then
                            Return MeasurementSizingMethods.Fixed
                        ElseIf oDimension.CurrentAnswer.BackendName = "Yes - Proportional" Then
                            nReturn = MeasurementSizingMethods.Proportional
                        End If
                    End If
                End If
            End If
            If AssignedMull.BottomWindows.Count = 1 Then
                Dim oWindow As AWindow = TryCast(AssignedMull.BottomWindows.Item(0), AWindow)
                If EqualWithinFiveDecimals(AssignedMull.Width, oWindow.Width) Then
                    Dim oDimension As Dimension = oWindow.Dimensions.Item("Hold Width")
                    If Not oDimension Is Nothing AndAlso Not oDimension.CurrentAnswer Is Nothing Then
                        If oDimension.CurrentAnswer.BackendName = "Yes - Fixed" Then
                            Return MeasurementSizingMethods.Fixed
                        ElseIf oDimension.CurrentAnswer.BackendName = "Yes - Proportional" Then
                            nReturn = MeasurementSizingMethods.Proportional
                        End If
                    End If
                End If
            End If
        End If
        Return nReturn
    End Function

    ''' <summary>
    ''' Helper method for the sizing logic used by the hold height linking
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetVMullHoldHeight() As MeasurementSizingMethods
        ' Uses the same precedence as GetHMullHoldWidth, but reads the left and right windows,
        ' compares their heights with the mull height and uses the "Hold Height" dimension.
        Dim nReturn As MeasurementSizingMethods = MeasurementSizingMethods.Standard
        If Not AssignedMull Is Nothing Then
            If AssignedMull.LeftWindows.Count = 1 Then
                Dim oWindow As AWindow = TryCast(AssignedMull.LeftWindows.Item(0), AWindow)
                If EqualWithinFiveDecimals(AssignedMull.Height, oWindow.Height) Then
                    Dim oDimension As Dimension = oWindow.Dimensions.Item("Hold Height")
                    If Not oDimension Is Nothing AndAlso Not oDimension.CurrentAnswer Is Nothing Then
                        If oDimension.CurrentAnswer.BackendName = "Yes - Fixed" Then
                            Return MeasurementSizingMethods.Fixed
                        ElseIf oDimension.CurrentAnswer.BackendName = "Yes - Proportional" Then
                            nReturn = MeasurementSizingMethods.Proportional
                        End If
                    End If
                End If
            End If
            If AssignedMull.RightWindows.Count = 1 Then
                Dim oWindow As AWindow = TryCast(AssignedMull.RightWindows.Item(0), AWindow)
                If EqualWithinFiveDecimals(AssignedMull.Height, oWindow.Height) Then
                    Dim oDimension As Dimension = oWindow.Dimensions.Item("Hold Height")
                    If Not oDimension Is Nothing AndAlso Not oDimension.CurrentAnswer Is Nothing Then
                        If oDimension.CurrentAnswer.BackendName = "Yes - Fixed" Then
                            Return MeasurementSizingMethods.Fixed
                        ElseIf oDimension.CurrentAnswer.BackendName = "Yes - Proportional" Then
                            nReturn = MeasurementSizingMethods.Proportional
                        End If
                    End If
                End If
            End If
        End If
        Return nReturn
    End Function
#End Region

#Region " XML Methods "

    ''' <summary>
    ''' Adds all required custom serialization data to the stream writer.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        ' The base data is written first, then one MullOrientation element whose Value attribute
        ' is the enum's integer value, which LoadCustomSerialization converts back.
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("MullOrientation")
        Writer.WriteAttributeString("Value", CInt(Me.MullOrientation).ToString)
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Loads all of the XML data specific to this mull ADP
    ''' </summary>
    ''' <param name="SourceNode"></param>
    ''' <param name="FoundStandardValue"></param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <returns></returns>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReturn As String = ""

        Select Case SourceNode.Name
            Case "MullOrientation"
                ' FoundStandardValue carries the integer written by AppendCustomSerialization;
                ' CInt throws if it is not numeric.
                Me.MullOrientation = CType(CInt(FoundStandardValue), MullOrientations)

            Case Else
                ' Unrecognised nodes go to the base loader, and its returned text is passed back
                ' to the caller.
                sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return sReturn
    End Function
#End Region

End Class
