''' <summary>
''' Describes a product by five keys (series, product type, base product type, shape and product
''' configuration) and finds the most specific template entry for it. GenerateOrderedList builds one
''' helper for every subset of those keys, with the dropped keys left blank, ordered from all five
''' keys down to none. GetMatchedTypicalGrilleSettings walks that list and returns the first source
''' entry whose key equals the candidate's combo ID. The Matches overloads compare either through
''' the combo ID string or key by key, and every property set raises PropertyChanged.
''' </summary>
Public Class TemplateOrderingHelper
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Const BlankSeries As Integer = 0
    ''' <summary>
    ''' Nothing assigned to an enum type gives its default value of zero, so each blank is the zero
    ''' value of its enum. A key left blank in a helper therefore compares equal only to that zero
    ''' value.
    ''' </summary>
    Public Const BlankProductType As WeltaRia.ProductTypes = Nothing
    Public Const BlankShape As WeltaRia.WindowTypes = Nothing
    Public Const BlankProductConfiguration As WeltaRia.ProductConfigurations = Nothing

    ''' <summary>
    ''' Fields start blank, so a helper built with the parameterless constructor matches only an
    ''' all-blank template.
    ''' </summary>
    Private iSeriesID As Integer = BlankSeries
    Private oProductType As WeltaRia.ProductTypes = BlankProductType
    Private oBaseProductType As WeltaRia.ProductTypes = BlankProductType
    Private oShape As WeltaRia.WindowTypes = BlankShape
    Private oProductConfiguration As WeltaRia.ProductConfigurations = BlankProductConfiguration

    Public Sub New()
        MyBase.New()

    End Sub
    Public Sub New(ByVal NewSeriesID As Integer, ByVal NewProductType As WeltaRia.ProductTypes, ByVal NewBaseProductType As WeltaRia.ProductTypes, ByVal NewShape As WeltaRia.WindowTypes, ByVal NewProductConfiguration As WeltaRia.ProductConfigurations)
        Me.New()
        Me.SeriesID = NewSeriesID
        Me.ProductType = NewProductType
        Me.BaseProductType = NewBaseProductType
        Me.Shape = NewShape
        Me.ProductConfiguration = NewProductConfiguration
    End Sub
    ''' <summary>
    ''' Copies the five keys from a window, mapping its WindowType to Shape. A Nothing window throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal SourceWindow As WeltaRia.AWindow)
        Me.New()
        Me.SeriesID = SourceWindow.SeriesID
        Me.ProductType = SourceWindow.ProductType
        Me.BaseProductType = SourceWindow.BaseProductType
        Me.Shape = SourceWindow.WindowType
        Me.ProductConfiguration = SourceWindow.ProductConfiguration
    End Sub

    ''' <summary>
    ''' The outer loop runs over specificity and the inner loop over source entries, so a more
    ''' specific candidate wins wherever its key sits in the dictionary. Example: given one key
    ''' built from series and product type only, and another built from every key except
    ''' ProductConfiguration, the second is returned at candidate 1, before the
    ''' series-and-product-type candidate at position 16 is tried. Returns Nothing when no candidate
    ''' matches, including for an empty SourceList. The dictionary returned is the source's own
    ''' instance.
    ''' </summary>
    Public Function GetMatchedTypicalGrilleSettings(ByVal SourceList As Dictionary(Of String, Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object)))) As Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object))
        Dim ReturnSorted As New SortedDictionary(Of Single, Object)
        Dim GenOrder As List(Of TemplateOrderingHelper) = Me.GenerateOrderedList
        Dim MatchesMade As New List(Of String)
        Dim bMatchFound As Boolean = False
        ' Makes up to 32 times the number of keys comparisons, and each one rebuilds the
        ' candidate's combo ID.
        For x As Integer = 0 To GenOrder.Count - 1
            For Each kvp As KeyValuePair(Of String, Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object))) In SourceList
                If GenOrder(x).Matches(kvp.Key) Then
                    Return kvp.Value
                End If
            Next kvp
        Next x
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns 32 helpers, one per subset of the five keys: one with all five keys, five with four,
    ''' ten with three, ten with two, five with one, and one with none. Within each tier the later
    ''' keys are dropped first, so ties favour keeping Series. For example, among the four-key
    ''' candidates, dropping ProductConfiguration is tried before dropping Shape. Keys that are
    ''' already blank on this helper make some candidates identical, which only repeats comparisons.
    ''' </summary>
    Public Function GenerateOrderedList() As List(Of TemplateOrderingHelper)
        Dim ReturnList As New List(Of TemplateOrderingHelper)

        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, False, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, True, True))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, False, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, True, False))
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, False, True))
        ' The last candidate is all blank, so an all-blank template key acts as the final
        ' fallback.
        ReturnList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, False, False))
        Return ReturnList
    End Function
    Public Function Matches(ByVal TemplateComboID As String) As Boolean
        ' The arguments go to GetTemplateComboID in the order series, product type, shape, base
        ' product type, configuration, which differs from the property order. Keep that order when
        ' changing this call.
        Return (SharedLibrary.GetTemplateComboID(Me.SeriesID, Me.ProductType, Me.Shape, Me.BaseProductType, Me.ProductConfiguration) = TemplateComboID)
    End Function

    ''' <summary>
    ''' Key-by-key equality with no wildcard: all five keys must be equal, and a blank key here
    ''' matches only a blank key on the limitation value.
    ''' </summary>
    Public Function Matches(ByVal SourceLimitationValue As WeltaRia.LimitationValue) As Boolean
        If Me.SeriesID <> SourceLimitationValue.SeriesID Then Return False
        If Me.ProductType <> SourceLimitationValue.ProductType Then Return False
        If Me.BaseProductType <> SourceLimitationValue.BaseProductType Then Return False
        If Me.Shape <> SourceLimitationValue.Shape Then Return False
        If Me.ProductConfiguration <> SourceLimitationValue.ProductConfiguration Then Return False
        Return True
    End Function


    ''' <summary>
    ''' Starts from a fresh helper whose keys are all blank and copies only the flagged keys from
    ''' this one. The new helper has no event handlers attached.
    ''' </summary>
    Private Function GenerateHelperByGeneralAssignment(ByVal AssignSeries As Boolean _
                                                       , ByVal AssignProductType As Boolean _
                                                       , ByVal AssignBaseProductType As Boolean _
                                                       , ByVal AssignShape As Boolean _
                                                       , ByVal AssignProductConfiguration As Boolean) As TemplateOrderingHelper
        Dim ReturnHelper As New TemplateOrderingHelper
        If AssignSeries Then ReturnHelper.SeriesID = Me.SeriesID
        If AssignProductType Then ReturnHelper.ProductType = Me.ProductType
        If AssignBaseProductType Then ReturnHelper.BaseProductType = Me.BaseProductType
        If AssignShape Then ReturnHelper.Shape = Me.Shape
        If AssignProductConfiguration Then ReturnHelper.ProductConfiguration = Me.ProductConfiguration
        Return ReturnHelper
    End Function


    ''' <summary>
    ''' Each setter raises PropertyChanged even when the value is unchanged.
    ''' </summary>
    Public Property SeriesID() As Integer
        Get
            Return iSeriesID
        End Get
        Set(ByVal value As Integer)
            iSeriesID = value
            Me.OnPropertyChanged("SeriesID")
        End Set
    End Property
    Public Property ProductType() As WeltaRia.ProductTypes
        Get
            Return oProductType
        End Get
        Set(ByVal value As WeltaRia.ProductTypes)
            oProductType = value
            Me.OnPropertyChanged("ProductType")
        End Set
    End Property

    Public Property BaseProductType() As WeltaRia.ProductTypes
        Get
            Return oBaseProductType
        End Get
        Set(ByVal value As WeltaRia.ProductTypes)
            oBaseProductType = value
            Me.OnPropertyChanged("BaseProductType")
        End Set
    End Property

    Public Property Shape() As WeltaRia.WindowTypes
        Get
            Return oShape
        End Get
        Set(ByVal value As WeltaRia.WindowTypes)
            oShape = value
            Me.OnPropertyChanged("Shape")
        End Set
    End Property
    Public Property ProductConfiguration() As WeltaRia.ProductConfigurations
        Get
            Return oProductConfiguration
        End Get
        Set(ByVal value As WeltaRia.ProductConfigurations)
            oProductConfiguration = value

            Me.OnPropertyChanged("ProductConfiguration")
        End Set
    End Property
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so the setters work without
    ''' subscribers.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
End Class
