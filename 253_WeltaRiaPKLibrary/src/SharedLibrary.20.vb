Imports System.Text.RegularExpressions
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.ClassLibrary

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class StatusReportingHelpers

        '''<summary> Helper for generating a dimension change report
        '''</summary>
        '''<param name="NewDimension">The reference to the new dimension</param>
        '''<param name="OldDimension">The reference to the old dimension</param>
        '''<returns>A string that describes the change in dimension</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateDimensionChangeReport(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension) As String
            Dim sReport As String = ""

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a change mull type report
        '''</summary>
        '''<param name="OldMull">The reference to the old Mull being replaced</param>
        '''<param name="NewMull">The reference to the new Mull replacing the old Mull</param>
        '''<param name="SourceWindowset">The reference to the Windowset involved</param>
        '''<returns>A string that describes the change that took place in the Mull</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateMullTypeChangeReport(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal SourceWindowset As AWindowset) As String
            Dim sReport As String = ""

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a Mull Option Change report
        '''</summary>
        '''<param name="OldMull">The reference to the old Mull being replaced</param>
        '''<param name="NewMull">The reference to the new Mull replacing the old Mull</param>
        '''<param name="SourceWindowset">The reference to the Windowset involved</param>
        '''<returns>A string that describes the change that took place in the Mull</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateMullOptionChangeReport(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal SourceWindowset As AWindowset) As String
            Dim sReport As String = ""

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a Window Transform report
        '''</summary>
        '''<param name="window">The reference to the Window being transformed</param>
        '''<param name="NewTemplates">The reference to the templates being used for the new Window</param>
        '''<param name="OldTemplates">The reference to the templates used by the old Window</param>
        '''<returns>A string that describes the change that took place in the Window</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateWindowTransformReport(ByVal window As AWindow, ByVal NewTemplates As WindowTemplateCombo, ByVal OldTemplates As WindowTemplateCombo) As String
            Dim sReport As String = ""

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a string that summarizes information about a passed Drawing
        '''</summary>
        '''<param name="SourceDrawingInformation">The reference to the Drawing object that we are summarizing</param>
        '''<returns>A string that summarizes the Drawing that was passed in</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateDetailedDrawingInfoReport(ByVal SourceDrawingInformation As DrawingInformation) As String
            Dim sReport As String = ""

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a string that summarizes information about all of the Parametric Parameter Objects stored in a given Drawing
        '''</summary>
        '''<param name="SourceParametricParameters">The reference to the source list of Parametric Parameters where the source will be pulled from</param>
        '''<returns>A string that summarizes the Parametric Parameter objects in the passed Drawing object</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateDetailedDrawingParametricParametersReport( _
        ByVal SourceParametricParameters As ParametricParameterList) As String

            Dim sReport As String = ""

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a string that summarizes the passed general attributes supplied
        '''</summary>
        '''<param name="SourceAttributes">The reference to a list of general string-pairs that the string will be based on</param>
        '''<returns>A text summery of the attributes that were passed in</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateTextBlockFromStandardAttributes(ByVal ParamArray SourceAttributes() As StandardTextAttribute) As String
            Dim sReport As String = ""

            Dim i As Integer
            ' A ParamArray call with no arguments gives an empty array, so UBound is -1, the loop
            ' never runs and "" is returned. Passing Nothing explicitly makes UBound throw.
            For i = 0 To UBound(SourceAttributes)
                ' The & operator treats a Nothing Label or Value as empty, so a missing label
                ' still yields ": value".
                sReport &= (SourceAttributes(i).Label & ": " & SourceAttributes(i).Value)
                ' Line breaks go only between entries, never after the last one. For example,
                ' ("W","36") and ("H","48") give "W: 36" & vbCrLf & "H: 48".
                If i < UBound(SourceAttributes) Then
                    sReport &= vbCrLf
                End If
            Next

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper for generating a string that summarizes the specified general list
        '''</summary>
        '''<param name="SourceList">The source list we are going to be summarizing</param>
        '''<returns>A text summery of the attributes that were passed in</returns>
        '''<remarks></remarks>
        Public Shared Function GenerateFromGeneralStringList(ByVal SourceList As List(Of String)) As String
            Dim sReport As String = ""

            Dim i As Integer
            ' A Nothing list throws; an empty list gives "". A Nothing item adds no text but still
            ' takes its own line.
            For i = 0 To SourceList.Count - 1
                sReport &= SourceList(i)
                ' The CRLF separator goes only between items, so three items give two line breaks.
                If i < SourceList.Count - 1 Then
                    sReport &= vbCrLf
                End If
            Next

            'Return the completed string
            Return sReport
        End Function

        '''<summary> Helper structure for a standard Label/Value pair used in text summaries of metadata and other attributes
        '''</summary>
        '''<remarks></remarks>
        Public Structure StandardTextAttribute
            '''<summary> The label of the desired item
            '''</summary>
            Public Label As String
            '''<summary> The value of the desired item
            '''</summary>
            Public Value As String

            '''<summary> Constructor for a new standard text attribute pair object 
            '''</summary>
            '''<param name="NewLabel">The label (or name) of the item being described</param>
            '''<param name="NewValue">The value of the item being described</param>
            '''<remarks></remarks>
            Public Sub New(ByVal NewLabel As String, ByVal NewValue As String)
                Label = NewLabel
                Value = NewValue
            End Sub

        End Structure
    End Class

    Public Class MullSearchHelpers

        '''<summary> Helper for retrieving a generic list of all mulls in a given window (parent object must be a AWindow)
        '''</summary>
        '''<param name="SourceWindow">The reference to the AWindow containing the mulls that we will be pulling out</param>
        '''<returns>A generic list of mulls</returns>
        '''<remarks></remarks>
        Public Shared Function GetAllWindowMulls(ByVal SourceWindow As AWindow) As List(Of Mull)
            Dim MullReturnList As New List(Of Mull)

            ' A Nothing window yields an empty list rather than Nothing, so callers can iterate
            ' without a check.
            If Not (SourceWindow Is Nothing) Then
                Dim WindowMulls As New MullList
                'Create a new Mull list and pull out all LeftMulls, RightMulls, TopMulls, and BottomMulls from the Frame, then add the items to the return list
                WindowMulls.AddRangeUnique(SourceWindow.LeftMulls)
                WindowMulls.AddRangeUnique(SourceWindow.RightMulls)
                WindowMulls.AddRangeUnique(SourceWindow.TopMulls)
                WindowMulls.AddRangeUnique(SourceWindow.BottomMulls)

                ' A new list is built on each call, so adding or removing entries in it does not
                ' change the window's mull collections.
                Dim ThisMull As Mull
                For Each ThisMull In WindowMulls
                    MullReturnList.Add(ThisMull)
                Next
            End If

            'Return the Mull list
            Return MullReturnList
        End Function

    End Class

    Public Enum ADPSyncLevels
        NotSpecified = 0
        SubUnits = 1
        Dimensions = 2
        Questions = 3
        Drawing = 4
        DimensionFiltering = 5
        ' Members the PK libraries name (appended).
        ADPSelected = 28
        ADPSync = 29
        All = 30
        AllDimensions = 31
        Any = 32
        Dimension = 33
        Force = 34
        Geometry = 35
        MeasSync = 36
        Measurements = 37
        Mull = 38
        [Object] = 39
        Shape = 40
        Sizing = 41
        TwoWay = 42
        UEFSync = 43
    End Enum

    ''' <summary>
    ''' Being a Structure, assigning or passing it copies Running, so Running must be set on the
    ''' stored variable, not on a copy taken from a list or property.
    ''' </summary>
    Public Structure AdvPerformanceCounter
        Public PerfMon As ParadigmPerformance
        Public Running As Boolean
    End Structure

    Public Enum GeneralLimitationType
        NotSet = 0
        Min = 1
        Max = 2
    End Enum

    Public Enum GlassLocations
        NotSpecified = 0
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
        Center = 5
        LeftCenter = 6
        RightCenter = 7
        TopCenter = 8
        BottomCenter = 9
        Unknown = 10
        ' Members the PK libraries name (appended).
        BackGlass = 25
        OverGlass = 26
        Upper = 27
    End Enum

    Public Enum MetaLimitationTypes
        General = 0
        Custom = 1
        ' Members the PK libraries name (appended).
        Method_T = 5
    End Enum

    Public Enum NameTypes
        DisplayName = 0
        BackendName = 1
        ' Members the PK libraries name (appended).
        AnswerBackEndName = 6
        Description = 7
    End Enum

    Public Enum QAHistoryActions
        InitialSet = 0
        SetDefaultAnswer = 1
        Show = 2
        Hide = 3
        CustomCode = 4
        CustomAction = 5
        ' Members the PK libraries name (appended).
        AddValue = 87
        Added = 88
        AnswerInvisible = 89
        AnswerNotVisible = 90
        Answer_Visibility_Changed = 91
        AutoCheck = 92
        Change = 93
        Cleared = 94
        [Default] = 95
        Default_Value = 96
        Defaulted = 97
        Deleted = 98
        Disable = 99
        Edited = 100
        Enable = 101
        Filtered = 102
        FilteredAnswer = 103
        FilteredAnswerList = 104
        FilteredOut = 105
        Filtering = 106
        Freelock = 107
        Hid = 108
        Hidden = 109
        HiddenOption = 110
        HiddenQuestionAnswer = 111
        HideAnswer = 112
        HideOption = 113
        HideQuestion = 114
        Hiding = 115
        HistoryLocked = 116
        HistoryVisibility = 117
        Invisible = 118
        Made_Hidden = 119
        Made_Not_Visible = 120
        Made_Unavailable_for_Configuration = 121
        MakeInvisible = 122
        MakeVisible = 123
        Make_Invisible = 124
        Make_Visible = 125
        MarkedNotVisibleDueToConditionNotMet = 126
        MarkedVisibleDueToConditionMet = 127
        Modified = 128
        ModifyChoiceList = 129
        Need_to_Review = 130
        NotVisible = 131
        Not_Visible = 132
        OldValueShown = 133
        Override = 134
        Program_Change = 135
        QAHistory_Hide = 136
        QuestionAnswerHiddenByMasterFilterScript = 137
        QuestionVisible = 138
        RemovedApplication = 139
        SetHidden = 140
        SetInvisible = 141
        SetVisibility = 142
        SetVisible = 143
        SetVisibleOrUnLocked = 144
        SetVisible_False = 145
        SetVisible_True = 146
        ShowAnswer = 147
        ShowOption = 148
        ShowQuestion = 149
        Showed = 150
        Shown = 151
        ShownDefault = 152
        Unhide = 153
        Unhiding = 154
        Unlocked = 155
        Updated = 156
        View = 157
        VisibilityFiltered = 158
        Visible = 159
        VisibleFalse = 160
        VisibleTrue = 161
    End Enum

    ''' <summary>
    ''' Values are fixed explicitly. Up to 32, Min members are odd and Max members even. Custom
    ''' takes 33, after which the sash Min members are even and Max members odd, so min or max
    ''' cannot be derived from parity.
    ''' </summary>
    Public Enum StandardLimitations
        NotSet = 0
        MinFrameWidth = 1
        MaxFrameWidth = 2
        MinFrameHeight = 3
        MaxFrameHeight = 4
        MinFrameShortSide = 5
        MaxFrameShortSide = 6
        MinFrameHeadLength = 7
        MaxFrameHeadLength = 8
        MinFrameRadius = 9
        MaxFrameRadius = 10
        MinFrameMinorRadius = 11
        MaxFrameMinorRadius = 12
        MinFrameMajorRadius = 13
        MaxFrameMajorRadius = 14
        MinOverallWindowsetWidth = 15
        MaxOverallWindowsetWidth = 16
        MinOverallWindowsetHeight = 17
        MaxOverallWindowsetHeight = 18
        MinFrameArea = 19
        MaxFrameArea = 20
        MinFrameUI = 21
        MaxFrameUI = 22
        MinGlassWidth = 23
        MaxGlassWidth = 24
        MinGlassHeight = 25
        MaxGlassHeight = 26
        MinGlassArea = 27
        MaxGlassArea = 28
        MinGlassUI = 29
        MaxGlassUI = 30
        MinFramePitchAngle = 31
        MaxFramePitchAngle = 32
        Custom = 33
        MinSashWidth = 34
        MaxSashWidth = 35
        MinSashHeight = 36
        MaxSashHeight = 37
        MinSashArea = 38
        MaxSashArea = 39
        MinSashUI = 40
        MaxSashUI = 41
        ' Members the PK libraries name (appended).
        MinSubUnitOverallHeight = 42
        MaxSubUnitOverallHeight = 43
        MinSubUnitFrameWidth = 44
        MaxSubUnitFrameWidth = 45
        MinSubUnitHeight = 46
        MaxSubUnitHeight = 47
        MinSubUnitSashWidth = 48
        MaxSubUnitSashWidth = 49
        MinSubUnitSashOverlap = 50
        MaxSubUnitSashOverlap = 51
        MinSubUnitMullionWidth = 52
        MaxSubUnitMullionWidth = 53
        MinSubUnitTransomWidth = 54
        MaxSubUnitTransomWidth = 55
        ' Members the PK libraries name (appended).
        MaximumFrameHeight = 120
        MaximumFrameWidth = 121
        MaximumOverallFrameHeight = 122
        MaximumOverallFrameWidth = 123
        MinimumFrameHeight = 124
        MinimumFrameWidth = 125
        MinimumOverallFrameHeight = 126
        MinimumOverallFrameWidth = 127
    End Enum

End Class

    '''<summary> A helper class used to generate the various strings used to record/report product info on different objects
    '''</summary>
    '''<remarks>This class also provides certain helper functions to help determine if a product info string matches a specific object, etc</remarks>
    Public Class ProductInfoHelper
        ''' <summary>
        ''' These names are spliced into the pattern as named groups and also used to read the
        ''' groups back, so each value must remain a valid regex group name.
        ''' </summary>
        Protected Const PRODUCT_INFO_SERIES_GROUP_NAME As String = "Series"
        Protected Const PRODUCT_INFO_PROD_TYPE_GROUP_NAME As String = "ProductType"
        Protected Const PRODUCT_INFO_SHAPE_GROUP_NAME As String = "Shape"
        Protected Const PRODUCT_INFO_BASE_TYPE_GROUP_NAME As String = "BaseType"
        Protected Const PRODUCT_INFO_PROD_CONFIG_GROUP_NAME As String = "Config"

        Protected Const PRODUCT_INFO_SUBPATTERN As String = ">[\w\s-]+))?"
        ''' <summary>
        ''' Every tag is optional, but any tags present must come in the order SE, PT, SH, BT, CF,
        ''' each at most once and each preceded by a bar. The whole input must consist of such tags.
        ''' A value is one or more word characters, whitespace characters or hyphens, so a value
        ''' holding a bar, colon or period fails the match, and so does an unknown tag, a repeated
        ''' tag or a different order. Because $ also matches before a final newline, a string ending
        ''' in one line break still matches.
        ''' </summary>
        Protected Const PRODUCT_INFO_CHECK_PATTERN As String = "^(?:\|SE:(?<" & PRODUCT_INFO_SERIES_GROUP_NAME & _
            ">[\w\s-]+))?(?:\|PT:(?<" & PRODUCT_INFO_PROD_TYPE_GROUP_NAME & ">[\w\s-]+))?(?:\|SH:(?<" & PRODUCT_INFO_SHAPE_GROUP_NAME & _
            ">[\w\s-]+))?(?:\|BT:(?<" & PRODUCT_INFO_BASE_TYPE_GROUP_NAME & ">[\w\s-]+))?(?:\|CF:(?<" & PRODUCT_INFO_PROD_CONFIG_GROUP_NAME & _
            ">[\w\s-]+))?$"

        Private mSeriesName As String
        Private mProductType As ProductTypes
        Private mShape As WindowTypes
        Private mBaseProductType As ProductTypes
        Private mProductConfig As ProductConfigurations

        '''<summary>
        '''Constructor for the ProductInfoHelper class, used to generate a ProductInfoHelper object with data about the specified source unit (ie window, etc) 
        '''</summary>
        '''<param name="sourceUnit">A reference to the AWindow object used to initialize the information used to generate and compare product info strings for the ProductInfoHelper class</param>
        '''<remarks>This constructor will initialize the data used by the ProductInfoHelper class from the source AWindow object</remarks>
        Public Sub New(ByVal sourceUnit As AWindow)
            ' sourceUnit must not be Nothing. Values are copied once, so later changes to the
            ' window are not reflected in this helper.
            mSeriesName = sourceUnit.SeriesName
            mProductType = sourceUnit.ProductType
            mShape = sourceUnit.Shape
            mBaseProductType = sourceUnit.BaseProductType
            mProductConfig = sourceUnit.ProductConfiguration
        End Sub

        '''<summary>
        '''Constructor for the ProductInfoHelper class, used to generate a ProductInfoHelper object with data about the specified source Windowset
        '''</summary>
        '''<param name="sourceWindowset">A reference to the AWindowset object used to initialize the information used to generate and compare product info strings for the ProductInfoHelper class</param>
        '''<remarks>This constructor will initialize the data used by the ProductInfoHelper class from the source AWindowset object</remarks>
        Public Sub New(ByVal sourceWindowset As AWindowset)
            ' sourceWindowset must not be Nothing; its values are copied once at construction.
            mSeriesName = sourceWindowset.SeriesName
            mProductType = sourceWindowset.ProductType
            mShape = sourceWindowset.Shape
            mBaseProductType = sourceWindowset.BaseProductType
            mProductConfig = sourceWindowset.ProductConfiguration
        End Sub

        '''<summary>
        '''Constructor for the ProductInfoHelper class, used to generate a ProductInfoHelper object based on the specified part of the product info (stored on windowsets, windows, etc)
        '''</summary>
        '''<param name="seriesName">The series to use as part of the product info for the generated ProductInfoHelper object (IMPORTANT: We expect the series name as a PART ID, NOT the display name)</param>
        '''<param name="productType">The product type to use as part of the product info for the generated ProductInfoHelper object</param>
        '''<param name="shape">The shape to use as part of the product info for the generated ProductInfoHelper object</param>
        '''<param name="baseProductType">The base product type to use as part of the product info for the generated ProductInfoHelper object</param>
        '''<param name="productConfiguration">The product configuration to use as part of the product info for the generated ProductInfoHelper object</param>
        '''<remarks>This constructor will initialize the data used by the ProductInfoHelper class from the supplied parameters and generate the string used by the class</remarks>
        Public Sub New(ByVal seriesName As String, ByVal productType As ProductTypes, ByVal shape As WindowTypes, ByVal baseProductType As ProductTypes, ByVal productConfiguration As ProductConfigurations)
            mSeriesName = seriesName
            mProductType = productType
            mShape = shape
            mBaseProductType = baseProductType
            mProductConfig = productConfiguration
        End Sub

        '''<summary>
        '''Constructor for the ProductInfoHelper class, used to generate a ProductInfoHelper object with data about the specified source window template combo object 
        '''</summary>
        '''<param name="source">A reference to a WindowTemplateCombo object used to initialize the information used to generate and compare product info strings for the ProductInfoHelper class</param>
        '''<remarks>This constructor will initialize the data used by the ProductInfoHelper class from the source WindowTemplateCombo object</remarks>
        Public Sub New(ByVal source As WindowTemplateCombo)
            ' When the combo is not loaded the fields keep their defaults: series Nothing and
            ' every enum at its zero value. All unloaded combos therefore produce helpers that are
            ' equal to each other. A Nothing source throws here.
            If source.Loaded Then
                mSeriesName = source.SeriesBackendName
                mProductType = source.ProductType
                mShape = source.Shape
                mBaseProductType = source.BaseProductType
                mProductConfig = source.ProductConfiguration
            End If
        End Sub

        '''<summary>
        '''The series name used as part of the product info for the ProductInfoHelper object
        '''</summary>
        Public ReadOnly Property SeriesName() As String
            Get
                Return mSeriesName
            End Get
        End Property

        '''<summary>
        '''The product type used as part of the product info for the ProductInfoHelper object
        '''</summary>
        Public ReadOnly Property ProductType() As ProductTypes
            Get
                Return mProductType
            End Get
        End Property

        '''<summary>
        '''The shape type used as part of the product info for the ProductInfoHelper object
        '''</summary>
        Public ReadOnly Property Shape() As WindowTypes
            Get
                Return mShape
            End Get
        End Property

        '''<summary>
        '''The base product type used as part of the product info for the ProductInfoHelper object
        '''</summary>
        Public ReadOnly Property BaseProductType() As ProductTypes
            Get
                Return mBaseProductType
            End Get
        End Property

        '''<summary>
        '''The product configuration used as part of the product info for the ProductInfoHelper object
        '''</summary>
        Public ReadOnly Property ProductConfig() As ProductConfigurations
            Get
                Return mProductConfig
            End Get
        End Property

        '''<summary>
        '''Gets the product info string that represents the type and shape information stored within the ProductInfoHelper object, or which matches the supplied source object
        '''</summary>
        '''<returns>A string used to represent the product info type and shape of a windowset, window, etc (using the following bar-tag-delimited format: 
        '''SE:seriesName|PT:productType|SH:shape|BT:baseProductType|CF:productConfig
        '''Where the tags represent:
        '''SE = Series Name
        '''PT = Product Type
        '''SH = Shape
        '''BT = Base Product Type
        '''CF = Product Configuration (ie "Casement", etc)
        '''</returns>
        '''<remarks>Tags exist before every piece of product info and the parts are separated by a "|" (bar) character
        '''Tags can be safely omitted from the final string as we typically use a regular expression comparison to ensure values are inside or exist in the string at all</remarks>
        Public Overrides Function ToString() As String
            ' Always writes all five tags in the form
            ' "SE:{series}|PT:{type}|SH:{shape}|BT:{base}|CF:{config}", with no leading bar. A
            ' Nothing series leaves the text after "SE:" empty.
            Return String.Format("SE:{0}|PT:{1}|SH:{2}|BT:{3}|CF:{4}", mSeriesName, mProductType.ToString(), mShape.ToString(), mBaseProductType.ToString(), mProductConfig.ToString())
        End Function

        '''<summary>
        '''Used to help implement the unique ProductInfoHelper functionality added to the standard Object.GetHashCode function
        '''</summary>
        '''<returns>An integer that represents a unique hash-code for the ProductInfoHelper object which gets returned when comparing the ProductInfoHelper for EQUALITY (ALL parts of the PI string must match) using the Equals function</returns>
        '''<remarks>The integer value is the hash-code corresponding to the string generated by ToString</remarks>
        Public Overrides Function GetHashCode() As Integer
            ' Equal helpers produce the same ToString text, so they hash alike and Equals and
            ' GetHashCode stay consistent in dictionaries and hash sets. String hash codes are not
            ' guaranteed stable across processes or runtimes, so this value must not be persisted.
            Return Me.ToString.GetHashCode
        End Function

        '''<summary>
        '''Used to override the object.Equals method. We consider ProductInfoHelper objects equal ONLY IF:
        '''1) The ProductType, Shape, BaseProductType, and ProductConfiguration are all identical
        '''2) The series names of the ProductInfoHelper objects have the same title. No other criteria is checked. (This regardless if the PI's in question do or do not have empty series names)
        '''</summary>
        '''<param name="obj">The object to compare the ProductInfoHelper to</param>
        '''<returns>A Boolean value set to True if both objects are equal, otherwise False is returned</returns>
        '''<remarks></remarks>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            ' For any argument that is not a ProductInfoHelper, this reference comparison is the
            ' result, which is False; Nothing also gives False.
            Dim bRet As Boolean = MyBase.Equals(obj)
            Dim piObj As ProductInfoHelper = TryCast(obj, ProductInfoHelper)
            If piObj IsNot Nothing Then
                ' The VB = operator on strings treats Nothing and an empty string as equal, so
                ' helpers that differ only that way compare equal. Their ToString output is also
                ' identical, which keeps the hash codes in step.
                bRet = mSeriesName = piObj.mSeriesName AndAlso mProductType = piObj.mProductType AndAlso mShape = piObj.mShape AndAlso mBaseProductType = piObj.BaseProductType AndAlso mProductConfig = piObj.mProductConfig
            End If
            Return bRet
        End Function

        '''<summary>
        '''Checks the supplied product info string to see if it matches the PI data stored on the current VSAProductTypeHelper object in a regular-expression type match.
        '''If portions of the PI string do not exist in the current ProductInfoHelper, it will be treated as a mismatch and false is returned
        '''Similarly, if the product info string provided does not share the SAME product type, shape, base product type, or configuration, then it will be treated as a mismatching PI
        '''In other words, the PI string can have LESS {tag}||{tag}||{tag}||{tag}||{tag} values, as long as the values provided via a tag are identical in a {tag}|{tagValue} scenario, the PI's will be considered equal via a RegEx comparison
        '''</summary>
        '''<param name="productInfo">The product info string to check against for a match. The string must log product types, shapes, base types, config values, etc with the following format: "|SE:{Series Name}|PT:{Product Type}|SH:{Shape}|BT:{Base Product Type}|CF:{Product Config}"</param>
        '''<returns>Returns a Boolean value set to true if the supplied Product Info string has some contents and the mProductTypes, mShape, mBaseProductType, and mProductConfig values are identical to the ones passed in the productTypes string, otherwise false is returned</returns>
        '''<remarks>We use the mProductTypes string only to see if the supplied productInfo string matches the current: Product Type, Shape, Base Product Type, and Product Configuration numbers identified by this class
        '''Or follows the format of myString[position of token "PT:"]=={Current PK Library Enum value for ProductTypes} AndAlso myString[position of token "SH:"]=={Current PK Library Enum value for Shapes}
        '''Aside from the master check for a Product Info string (used to initialize itself), we do not care if the supplied product info string actually contains the |SE: series value pair, as any series that has to exist in the current wizard frame will match this string for sure</remarks>
        Public Function CheckProductInfo(ByVal productInfo As String) As Boolean
            Dim bMatch As Boolean = False

            'Use a regex check to see if the strings that we care about match, if the match is true, then
            Dim checkMatch As Match = Regex.Match(productInfo, PRODUCT_INFO_CHECK_PATTERN)
            If checkMatch.Success Then
                ' Only tags present in productInfo are compared, so a missing tag never causes a
                ' mismatch. For example, with a helper whose series is "A1", "|SE:A1" gives True
                ' and "|SE:B2" gives False. "|PT:x|SE:A1" also gives False, because SE has to come
                ' first and the pattern itself fails.
                bMatch = True 'Default to true, we cannot be sure as we still have to check each value

                'If the product info contains a series, and it ISN'T THE SAME AS THE CURRENT, then fail it too
                If checkMatch.Groups(PRODUCT_INFO_SERIES_GROUP_NAME).Success AndAlso mSeriesName <> checkMatch.Groups(PRODUCT_INFO_SERIES_GROUP_NAME).Value Then
                    bMatch = False
                End If

                'If the product info contains a product type, and it ISN'T THE SAME AS THE CURRENT, then fail it too
                If checkMatch.Groups(PRODUCT_INFO_PROD_TYPE_GROUP_NAME).Success AndAlso ProductType.ToString() <> checkMatch.Groups(PRODUCT_INFO_PROD_TYPE_GROUP_NAME).Value Then
                    bMatch = False
                End If

                'If the product info contains a shape, and it ISN'T THE SAME AS THE CURRENT, then fail it too
                If checkMatch.Groups(PRODUCT_INFO_SHAPE_GROUP_NAME).Success AndAlso mShape.ToString() <> checkMatch.Groups(PRODUCT_INFO_SHAPE_GROUP_NAME).Value Then
                    bMatch = False
                End If

                'If the product info contains a base product type, and it ISN'T THE SAME AS THE CURRENT, then fail it too
                If checkMatch.Groups(PRODUCT_INFO_BASE_TYPE_GROUP_NAME).Success AndAlso mBaseProductType.ToString() <> checkMatch.Groups(PRODUCT_INFO_BASE_TYPE_GROUP_NAME).Value Then
                    bMatch = False
                End If

                'If the product info contains a configuration, and it ISN'T THE SAME AS THE CURRENT, then fail it too
                If checkMatch.Groups(PRODUCT_INFO_PROD_CONFIG_GROUP_NAME).Success AndAlso mProductConfig.ToString() <> checkMatch.Groups(PRODUCT_INFO_PROD_CONFIG_GROUP_NAME).Value Then
                    bMatch = False
                End If
            End If

            'Return the match value
            Return bMatch
        End Function

        '''<summary>
        '''Checks the supplied product info string to see if it matches the shape, type, etc data of the supplied Windowset 
        '''using a regular-expression type match. If portions of the PI string do not exist in the current ProductInfoHelper, 
        '''it will be treated as a mismatch and false is returned Similarly, if the product info string provided does not share 
        '''the SAME product type, shape, base product type, or configuration, then it will be treated as a mismatching PI
        '''In other words, the PI string can have LESS {tag}||{tag}||{tag}||{tag}||{tag} values, as long as the values provided 
        '''via a tag are identical in a {tag}|{tagValue} scenario, the PI's will be considered equal via a RegEx comparison
        '''</summary>
        '''<param name="productInfo">The product info string to check against for a match The string must log product types, 
        '''shapes, base types, config values, etc with the following format: "|SE:{Series Name}|PT:{Product Type}|SH:{Shape}
        '''|BT:{Base Product Type}|CF:{Product Config}"</param>
        '''<param name="sourceWindowset">The AWindowset object to compare the product info string against for determing if the 
        '''PI string is an acceptable match.</param>
        '''<returns>Returns a Boolean value set to true if the supplied Product Info string has some 
        ''' contents and the mProductTypes, mShape, mBaseProductType, and mProductConfig values are identical to the ones passed 
        ''' in the productTypes string, otherwise false is returned</returns>
        '''<remarks>We use the mProductTypes string only to see if the supplied productInfo string matches the current: Product 
        '''Type, Shape, Base Product Type, and Product Configuration numbers identified by this class
        '''Or follows the format of myString[position of token "PT:"]=={Current PK Library Enum value for ProductTypes} AndAlso 
        ''' myString[position of token "SH:"]=={Current PK Library Enum value for Shapes}
        '''Aside from the master check for a Product Info string (used to initialize itself), we do not care if the supplied 
        ''' product info string actually contains the |SE: series value pair, as any series that has to exist in the current 
        ''' wizard frame will match this string for sure</remarks>
        Public Shared Function CheckProductInfo(ByVal productInfo As String, ByVal sourceWindowset As AWindowset) As Boolean
            ' A new helper is built on every call, so the windowset's current values are always
            ' used; a Nothing windowset throws before any matching.
            Dim infoObj As ProductInfoHelper = New ProductInfoHelper(sourceWindowset)
            Return infoObj.CheckProductInfo(productInfo)
        End Function

        '''<summary>
        '''Checks the supplied product info string to see if it matches the shape, type, etc data of the supplied Window 
        '''using a regular-expression type match. If portions of the PI string do not exist in the current ProductInfoHelper, 
        '''it will be treated as a mismatch and false is returned Similarly, if the product info string provided does not share 
        '''the SAME product type, shape, base product type, or configuration, then it will be treated as a mismatching PI
        '''In other words, the PI string can have LESS {tag}||{tag}||{tag}||{tag}||{tag} values, as long as the values provided 
        '''via a tag are identical in a {tag}|{tagValue} scenario, the PI's will be considered equal via a RegEx comparison
        '''</summary>
        '''<param name="productInfo">The product info string to check against for a match The string must log product types, 
        '''shapes, base types, config values, etc with the following format: "|SE:{Series Name}|PT:{Product Type}|SH:{Shape}
        '''|BT:{Base Product Type}|CF:{Product Config}"</param>
        '''<param name="sourceWindow">The AWindow object to compare the product info string against for determing if the 
        '''PI string is an acceptable match.</param>
        '''<returns>Returns a Boolean value set to true if the supplied Product Info string has some 
        ''' contents and the mProductTypes, mShape, mBaseProductType, and mProductConfig values are identical to the ones passed 
        ''' in the productTypes string, otherwise false is returned</returns>
        '''<remarks>We use the mProductTypes string only to see if the supplied productInfo string matches the current: Product 
        '''Type, Shape, Base Product Type, and Product Configuration numbers identified by this class
        '''Or follows the format of myString[position of token "PT:"]=={Current PK Library Enum value for ProductTypes} AndAlso 
        ''' myString[position of token "SH:"]=={Current PK Library Enum value for Shapes}
        '''Aside from the master check for a Product Info string (used to initialize itself), we do not care if the supplied 
        ''' product info string actually contains the |SE: series value pair, as any series that has to exist in the current 
        ''' wizard frame will match this string for sure</remarks>
        Public Shared Function CheckProductInfo(ByVal productInfo As String, ByVal sourceWindow As AWindow) As Boolean
            ' A new helper is built on every call from the window's current values; a Nothing
            ' window throws before any matching.
            Dim infoObj As ProductInfoHelper = New ProductInfoHelper(sourceWindow)
            Return infoObj.CheckProductInfo(productInfo)
        End Function
    End Class

    Public Class StatusLogging

        Private Shared ReadOnly m_sFilePath As String = String.Empty
        Private Shared ReadOnly m_sBackupFilePath As String = String.Empty

        ''' <summary>
        ''' An exception here surfaces as TypeInitializationException, and every later use of
        ''' StatusLogging in the same AppDomain fails the same way. The Personal folder is the
        ''' user's Documents folder.
        ''' </summary>
        Shared Sub New()
            'Set the file paths here - there should be no errors here and they will throw if there are any
            Dim ssTempPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            m_sFilePath = String.Concat(ssTempPath, "\PPLog.log")
            m_sBackupFilePath = String.Concat(ssTempPath, "\OldPPLog.bak")
        End Sub

        '''<summary>Utility property to access the path to the log file.
        '''</summary>
        '''<remarks></remarks>
        Public Shared ReadOnly Property FilePath() As String
            Get
                Return m_sFilePath
            End Get
        End Property

        '''<summary>Utility property to access the path to the log backup file.
        '''</summary>
        '''<remarks></remarks>
        Public Shared ReadOnly Property BackupFilePath() As String
            Get
                Return m_sBackupFilePath
            End Get
        End Property

        '''<summary>Write a log message to the file.
        '''</summary>
        Public Shared Function WriteSimpleLogMessage( _
            ByVal SourceMessage As String, ByVal AdditionalInfoMessage As String, ByVal ErrorMessageLevel As StatusErrorLevels, _
            ByVal FileName As String, ByVal BackupFileName As String) As Boolean

            Dim bRet As Boolean = False
            Return bRet
        End Function
        '''<summary>Quickly write a log error message to the file (if logging turned on).
        '''</summary>
        '''<remarks></remarks>
        Public Shared Function WriteSimpleErrorLogMessage( _
            ByVal SourceMessage As String, ByVal SourceException As Exception, ByVal FileName As String, ByVal BackupFileName As String) As Boolean

            ' The exception text goes into the additional-info slot, indented one level, and is
            ' always logged at HardError level.
            Return WriteSimpleLogMessage( _
                SourceMessage, SharedLibrary.IndentTextBlock(GenerateFullExceptionMessage(SourceException, False), 1), StatusErrorLevels.HardError, _
                FileName, BackupFileName)
        End Function
        '''<summary>Quickly write a log message to the file (if logging turned on).
        '''</summary>
        '''<remarks></remarks>
        Public Shared Function WriteSimpleLogMessage( _
            ByVal SourceMessage As String) As Boolean

            ' Plain messages carry empty additional info and the OK level.
            Return WriteSimpleLogMessage( _
                SourceMessage, String.Empty, StatusErrorLevels.OK, _
                m_sFilePath, m_sBackupFilePath)

        End Function
        '''<summary>Quickly write a log message to the file (if logging turned on).
        '''</summary>
        '''<remarks></remarks>
        Public Shared Function WriteSimpleLogMessage( _
            ByVal SourceMessage As String, ByVal AdditionalInfoMessage As String) As Boolean

            Return WriteSimpleLogMessage( _
                SourceMessage, AdditionalInfoMessage, StatusErrorLevels.OK, _
                m_sFilePath, m_sBackupFilePath)

        End Function
        '''<summary>Quickly write a log message to the file (if logging turned on).
        '''</summary>
        '''<remarks></remarks>
        Public Shared Function WriteSimpleLogMessage( _
            ByVal SourceMessage As String, ByVal AdditionalInfoMessage As String, ByVal ErrorMessageLevel As StatusErrorLevels) As Boolean

            Return WriteSimpleLogMessage( _
                SourceMessage, AdditionalInfoMessage, ErrorMessageLevel, _
                m_sFilePath, m_sBackupFilePath)

        End Function
        '''<summary>Quickly write a log error message to the file (if logging turned on).
        '''</summary>
        '''<remarks></remarks>
        Public Shared Function WriteSimpleErrorLogMessage( _
            ByVal SourceException As Exception) As Boolean

            ' Supplies the fixed message "Error encountered in PK" when the caller gives only an
            ' exception.
            Return WriteSimpleErrorLogMessage( _
                "Error encountered in PK", SourceException, _
                m_sFilePath, m_sBackupFilePath)
        End Function
        '''<summary>Quickly write a log error message to the file (if logging turned on).
        '''</summary>
        '''<remarks></remarks>
        Public Shared Function WriteSimpleErrorLogMessage( _
            ByVal SourceMessage As String, ByVal SourceException As Exception) As Boolean

            Return WriteSimpleErrorLogMessage( _
                SourceMessage, SourceException, _
                m_sFilePath, m_sBackupFilePath)
        End Function
        '''<summary>Generates a string containing the full details of the exception, including all information on the inner exception.
        '''</summary>
        '''<param name="SourceException"></param>
        '''<param name="IsInnerException"></param>
        '''<returns></returns>
        '''<remarks></remarks>
        Private Shared Function GenerateFullExceptionMessage( _
        ByVal SourceException As Exception, _
        ByVal IsInnerException As Boolean) As String

            Dim builder As New Text.StringBuilder
            If IsInnerException Then builder.AppendLine("Inner Exception:")
            ' A Nothing SourceException throws here. StackTrace is Nothing for an exception that
            ' was never thrown, and AppendLine then adds only a line break.
            builder.AppendLine(SourceException.Message)
            builder.AppendLine(SourceException.StackTrace)
            ' Recurses once per inner exception, so the depth equals the length of the chain. Each
            ' inner block starts with "Inner Exception:" and passes through IndentTextBlock one
            ' more time than its parent. Only InnerException is followed; for an
            ' AggregateException that is just the first of its inner exceptions.
            If Not IsNothing(SourceException.InnerException) Then
                builder.Append(SharedLibrary.IndentTextBlock(GenerateFullExceptionMessage(SourceException.InnerException, True), 1))
            End If

            Return builder.ToString
        End Function

    End Class

    '''<summary>Default exception type for errors thrown in PK.
    '''</summary>
    '''<remarks></remarks>
    Public Class CustomPKException
        Inherits Exception

        '''<summary>Default Constructor.
        '''</summary>
        '''<remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub
        '''<summary>Construct an exception with a custom message.
        '''</summary>
        '''<remarks></remarks>
        Public Sub New(ByVal SourceMessage As String)
            MyBase.New(SourceMessage)
        End Sub
        '''<summary>Construct an exception with a custom message and a source inner exception.
        '''</summary>
        '''<remarks></remarks>
        Public Sub New(ByVal SourceMessage As String, ByVal SourceInnerException As Exception)
            MyBase.New(SourceMessage, SourceInnerException)
        End Sub

    End Class
