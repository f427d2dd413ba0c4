' Holds one sizing entry for a grid manager: a numeric size, whether that size is fixed or a
' percentage, and lock and applied flags. Each setter stores the new value and raises
' PropertyChanged only when it differs from the current one, so listeners see real changes only.
' IsLocked merges the permanent and temporary locks into one answer. GetSerialization writes all
' five fields as child elements carrying a Value attribute, and LoadSerialization or
' GetFromSerialization read them back by element name. The equality operators compare only the
' size, the sizing method and Locked.
Imports System.ComponentModel
Imports System.Xml


''' <summary>
''' This class is used to store the height of a row in a ADPGridManager (only fixed heights) as well as 
''' the width values for the columns (as well as wether they represent fixed or percentage)
''' </summary>
''' <remarks></remarks>
Public Class ADPGridManagerColumn
    Implements INotifyPropertyChanged

#Region "Enumerations"
#End Region

#Region "Events"
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Private variables"
    Private dValue As Double = 0
    Private oSizingMethod As ADPGridManagerColumnSizingMethods = ADPGridManagerColumnSizingMethods.Percentage
    Private bLocked As Boolean = False
    ''' <summary>
    ''' A new column starts with value 0, percentage sizing, no locks and SizingApplied already
    ''' True.
    ''' </summary>
    Private bSizingApplied As Boolean = True
    Private bTempLocked As Boolean = False
#End Region

#Region "External Properties"
    Public Property Value() As Double
        Get
            Return Me.dValue
        End Get
        Set(ByVal value As Double)
            ' Double equality here is exact, so setting 0 on a new column raises nothing, while
            ' 0.1 raises one event.
            If (Me.dValue = value) = False Then
                Me.dValue = value
                Me.OnPropertyChanged("Value")
            End If
        End Set
    End Property
    Public Property SizingMethod() As ADPGridManagerColumnSizingMethods
        Get
            Return Me.oSizingMethod
        End Get
        Set(ByVal value As ADPGridManagerColumnSizingMethods)
            If (Me.oSizingMethod = value) = False Then
                Me.oSizingMethod = value
                Me.OnPropertyChanged("SizingMethod")
            End If
        End Set
    End Property
    Public Property Locked() As Boolean
        Get
            Return Me.bLocked
        End Get
        Set(ByVal value As Boolean)
            If (Me.bLocked = value) = False Then
                Me.bLocked = value
                Me.OnPropertyChanged("Locked")
            End If
        End Set
    End Property
    Public Property SizingApplied() As Boolean
        Get
            Return Me.bSizingApplied
        End Get
        Set(ByVal value As Boolean)
            If (Me.bSizingApplied = value) = False Then
                Me.bSizingApplied = value
                Me.OnPropertyChanged("SizingApplied")
            End If
        End Set
    End Property
    Public Property TempLocked() As Boolean
        Get
            Return Me.bTempLocked
        End Get
        Set(ByVal value As Boolean)
            If (Me.bTempLocked = value) = False Then
                Me.bTempLocked = value
                Me.OnPropertyChanged("TempLocked")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Goes through all the properties that could be locking this column and 
    ''' resizing will not be possible.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsLocked() As Boolean
        ' Either flag alone is enough to report the column as locked.
        If Me.Locked Or Me.TempLocked Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Responsible for performing any actions and throwing any events that are needed when a
    ''' property on the column is changed.
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

#Region "Operators"
    ''' <summary>
    ''' Both operands are dereferenced, so neither may be Nothing. Two columns with value 50,
    ''' percentage sizing and Locked False compare equal even when one is TempLocked and the other
    ''' is not.
    ''' </summary>
    Public Shared Operator =(ByVal ItemOne As ADPGridManagerColumn, ByVal ItemTwo As ADPGridManagerColumn) As Boolean
        'Unneccessary to check all properties since TempLocked and SizingApplied properties 
        'are used solely for temporary toggling in ADPGridManager
        If ItemOne.SizingMethod = ItemTwo.SizingMethod And _
            ItemOne.Value = ItemTwo.Value And _
            ItemOne.Locked = ItemTwo.Locked Then

            Return True
        End If
        Return False
    End Operator
    ''' <summary>
    ''' This is the exact negation of =: a difference in any one of the three compared fields makes
    ''' it True.
    ''' </summary>
    Public Shared Operator <>(ByVal ItemOne As ADPGridManagerColumn, ByVal ItemTwo As ADPGridManagerColumn) As Boolean
        'Unneccessary to check all properties since TempLocked and SizingApplied properties 
        'are used solely for temporary toggling in ADPGridManager
        If ItemOne.SizingMethod <> ItemTwo.SizingMethod Or _
            ItemOne.Value <> ItemTwo.Value Or _
            ItemOne.Locked <> ItemTwo.Locked Then

            Return True
        End If
        Return False
    End Operator
#End Region

#Region "Serialization"

    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        Dim Output As New System.Text.StringBuilder
        Dim xmlWriter As Xml.XmlWriter = Xml.XmlWriter.Create(Output, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)
        Dim oDummy As New GeneralShapeParametric

        xmlWriter.WriteStartElement("ADPGridManagerColumn")
        xmlWriter.WriteStartElement("Value", Nothing)
        ' Invariant culture makes 12.5 come out as "12.5" on any machine, matching the invariant
        ' Double.Parse in LoadSerialization.
        xmlWriter.WriteAttributeString("Value", Me.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        xmlWriter.WriteEndElement()
        xmlWriter.WriteStartElement("SizingMethod", Nothing)
        ' The enum is stored as its integer, which LoadSerialization turns back with CInt and
        ' CType.
        xmlWriter.WriteAttributeString("Value", CType(Me.SizingMethod, Integer).ToString)
        xmlWriter.WriteEndElement()
        xmlWriter.WriteStartElement("Locked", Nothing)
        ' Boolean.ToString gives "True" or "False", which Boolean.Parse accepts on load.
        xmlWriter.WriteAttributeString("Value", Me.Locked.ToString)
        xmlWriter.WriteEndElement()
        xmlWriter.WriteStartElement("SizingApplied", Nothing)
        xmlWriter.WriteAttributeString("Value", Me.SizingApplied.ToString)
        xmlWriter.WriteEndElement()
        xmlWriter.WriteStartElement("TempLocked", Nothing)
        xmlWriter.WriteAttributeString("Value", Me.TempLocked.ToString)
        xmlWriter.WriteEndElement()

        ' This closes the root element; flushing before Close makes sure the StringBuilder holds
        ' the whole text before it is returned.
        xmlWriter.WriteEndElement()
        xmlWriter.Flush()
        xmlWriter.Close()

        Return Output.ToString()
    End Function

    ''' <summary>
    ''' Only a node named ADPGridManagerColumn is read; any other node leaves the column untouched
    ''' and the result is still the empty ErrorString. Unknown child names are skipped, and a field
    ''' with no child element keeps its current value. Each changed field raises its own
    ''' PropertyChanged through the setters.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String
        Dim ErrorString As String = ""

        If ADPNode.Name = "ADPGridManagerColumn" Then

            For Each xNode As XmlNode In ADPNode.ChildNodes
                Dim AttName As String = ""
                ' When the attribute is absent AttName stays empty, which the Parse and CInt calls
                ' below do not accept, so they throw.
                If Not IsNothing(xNode.Attributes.Item("Value")) Then
                    AttName = xNode.Attributes.Item("Value").Value
                End If

                Select Case xNode.Name
                    Case "Value"
                        Value = Double.Parse(AttName, System.Globalization.CultureInfo.InvariantCulture)
                    Case "SizingMethod"
                        SizingMethod = CType(CInt(AttName), ADPGridManagerColumnSizingMethods)
                    Case "Locked"
                        Locked = Boolean.Parse(AttName)
                    Case "SizingApplied"
                        SizingApplied = Boolean.Parse(AttName)
                    Case "TempLocked"
                        TempLocked = Boolean.Parse(AttName)

                End Select
            Next
        End If

        Return ErrorString
    End Function

    ''' <summary>
    ''' Returns a fresh column filled from the node, or Nothing when the node has a different name;
    ''' CheckPKUpdate is passed through to LoadSerialization.
    ''' </summary>
    Shared Function GetFromSerialization(ByVal DrawingDetailNode As System.Xml.XmlNode, _
            ByVal CheckPKUpdate As Boolean, ByVal ParamArray ConstructorOptions() As Object) As ADPGridManagerColumn
        If DrawingDetailNode.Name = "ADPGridManagerColumn" Then
            Dim Column As New ADPGridManagerColumn()
            Column.LoadSerialization(DrawingDetailNode, CheckPKUpdate)
            Return Column
        End If

        Return Nothing

    End Function

#End Region

End Class
