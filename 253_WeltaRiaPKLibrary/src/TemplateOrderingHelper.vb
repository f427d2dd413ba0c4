''' <summary>
''' Describes a product by series, product type, base product type, shape and configuration, and
''' looks up grille settings keyed by template combo ID. It tries progressively less specific
''' combinations of those five fields. GenerateOrderedList produces 32 variants in which unselected
''' fields stay at the Blank constants, ordered from most to least specific.
''' GetMatchedTypicalGrilleSettings walks them in that order and returns the settings whose key
''' equals the first matching variant's combo ID. Every property setter raises PropertyChanged,
''' including during construction.
''' </summary>
Public Class TemplateOrderingHelper
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' These blank values mark a field as unspecified in a generated variant. Nothing on an enum
    ''' constant is the enum's zero value.
    ''' </summary>
    Public Const BlankSeries As Integer = 0
    Public Const BlankProductType As ProductTypes = Nothing
    Public Const BlankShape As WindowTypes = Nothing
    Public Const BlankProductConfiguration As ProductConfigurations = Nothing
    ''' <summary>
    ''' Fields start blank, so a helper made with New() describes the fully generic combination.
    ''' </summary>
    Private iSeriesID As Integer = BlankSeries
    Private oProductType As ProductTypes = BlankProductType
    Private oBaseProductType As ProductTypes = BlankProductType
    Private oShape As WindowTypes = BlankShape
    Private oProductConfiguration As ProductConfigurations = BlankProductConfiguration

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Assignments go through the property setters, so each raises PropertyChanged, though no
    ''' handler can be attached yet.
    ''' </summary>
    Public Sub New(ByVal NewSeriesID As Integer, ByVal NewProductType As ProductTypes, ByVal NewBaseProductType As ProductTypes, ByVal NewShape As WindowTypes, ByVal NewProductConfiguration As ProductConfigurations)
        Me.New
        Me.SeriesID = NewSeriesID
        Me.ProductType = NewProductType
        Me.BaseProductType = NewBaseProductType
        Me.Shape = NewShape
        Me.ProductConfiguration = NewProductConfiguration
    End Sub
    Public Sub New(ByVal SourceWindow As AWindow)
        Me.New
        Me.SeriesID = SourceWindow.SeriesID
        Me.ProductType = SourceWindow.ProductType
        Me.BaseProductType = SourceWindow.BaseProductType
        ' The window's WindowType supplies the Shape field.
        Me.Shape = SourceWindow.WindowType
        Me.ProductConfiguration = SourceWindow.ProductConfiguration
    End Sub


    ''' <summary>
    ''' The outer loop runs over specificity and the inner loop over the table, so the most specific
    ''' variant found anywhere in the table wins. Dictionary keys are unique, so at most one key can
    ''' equal a given variant and table order does not matter. Example: with keys for "series only"
    ''' and "all blank", a product with that series reaches the series-only variant at index 26
    ''' before the all-blank one at index 31. It returns Nothing if even the all-blank ID is absent.
    ''' </summary>
    Public Function GetMatchedTypicalGrilleSettings(ByVal SourceList As Dictionary(Of String, Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object)))) As Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object))
        Dim MatchedGrilleInfo As New SortedDictionary(Of Single, Object)
        Dim MatchedTemplateInfo As Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object))
        Dim OrderedList As List(Of TemplateOrderingHelper) = GenerateOrderedList()
        Dim Matched As Boolean
        Dim MatchStrengthList As New List(Of String)
        Matched = False
        For tempIndex As Integer = 0 To OrderedList.Count - 1
            For Each tempSetting As KeyValuePair(Of String, Dictionary(Of GrillePatternStandardProperties, SortedDictionary(Of Single, Object))) In SourceList
                If OrderedList.Item(tempIndex).Matches(tempSetting.Key) Then
                    MatchedTemplateInfo = tempSetting.Value
                    Return MatchedTemplateInfo
                End If
            Next
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' The order is 1 full variant, then 5 with four fields, 10 with three, 10 with two, 5 with
    ''' one, and finally the all-blank variant, 32 in total. Arguments follow the order series,
    ''' product type, base product type, shape, configuration. Within each group, variants keeping
    ''' SeriesID come first. The four-field group drops configuration, shape, base type, product
    ''' type and series, in that order.
    ''' </summary>
    Public Function GenerateOrderedList() As List(Of TemplateOrderingHelper)
        Dim tempList As New List(Of TemplateOrderingHelper)

        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, True, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, True, False, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, True, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, True, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, True, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(True, False, False, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, True, False, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, True, False, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, True, False))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, False, True))
        tempList.Add(Me.GenerateHelperByGeneralAssignment(False, False, False, False, False))
        Return tempList
    End Function

    ''' <summary>
    ''' Compares the ID that SharedLibrary.GetTemplateComboID builds from the five fields. Note that
    ''' Shape is passed before BaseProductType, unlike the field order used elsewhere.
    ''' </summary>
    Public Function Matches(ByVal TemplateComboID As String) As Boolean
        If SharedLibrary.GetTemplateComboID(Me.SeriesID, Me.ProductType, Me.Shape, Me.BaseProductType, Me.ProductConfiguration) = TemplateComboID Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Checks for an exact match on all five fields. A blank field here must equal the limitation
    ''' value's field, so blank does not act as a wildcard in this overload.
    ''' </summary>
    Public Function Matches(ByVal SourceLimitationValue As LimitationValue) As Boolean
        If Me.SeriesID <> SourceLimitationValue.SeriesID Then Return False
        If Me.ProductType <> SourceLimitationValue.ProductType Then Return False
        If Me.BaseProductType <> SourceLimitationValue.BaseProductType Then Return False
        If Me.Shape <> SourceLimitationValue.Shape Then Return False
        If Me.ProductConfiguration <> SourceLimitationValue.ProductConfiguration Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Returns a new helper with only the selected fields copied from this one, the rest left
    ''' blank. For example, (True, False, False, False, False) yields a helper with just SeriesID
    ''' set.
    ''' </summary>
    Private Function GenerateHelperByGeneralAssignment(ByVal AssignSeries As Boolean, ByVal AssignProductType As Boolean, ByVal AssignBaseProductType As Boolean, ByVal AssignShape As Boolean, ByVal AssignProductConfiguration As Boolean) As TemplateOrderingHelper
        Dim tempHelper As New TemplateOrderingHelper
        If AssignSeries Then tempHelper.SeriesID = Me.SeriesID
        If AssignProductType Then tempHelper.ProductType = Me.ProductType
        If AssignBaseProductType Then tempHelper.BaseProductType = Me.BaseProductType
        If AssignShape Then tempHelper.Shape = Me.Shape
        If AssignProductConfiguration Then tempHelper.ProductConfiguration = Me.ProductConfiguration
        Return tempHelper
    End Function
    Public Property SeriesID As Integer
        Get
            Return iSeriesID
        End Get
        Set(ByVal value As Integer)
            iSeriesID = value
            OnPropertyChanged("SeriesID")
        End Set
    End Property
    Public Property ProductType As ProductTypes
        Get
            Return oProductType
        End Get
        Set(ByVal value As ProductTypes)
            oProductType = value
            OnPropertyChanged("ProductType")
        End Set
    End Property
    Public Property BaseProductType As ProductTypes
        Get
            Return oBaseProductType
        End Get
        Set(ByVal value As ProductTypes)
            oBaseProductType = value
            OnPropertyChanged("BaseProductType")
        End Set
    End Property
    Public Property Shape As WindowTypes
        Get
            Return oShape
        End Get
        Set(ByVal value As WindowTypes)
            oShape = value
            OnPropertyChanged("Shape")
        End Set
    End Property
    Public Property ProductConfiguration As ProductConfigurations
        Get
            Return oProductConfiguration
        End Get
        Set(ByVal value As ProductConfigurations)
            oProductConfiguration = value
            OnPropertyChanged("ProductConfiguration")
        End Set
    End Property
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        ' The event is raised on every set, even when the new value equals the old one.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
End Class
