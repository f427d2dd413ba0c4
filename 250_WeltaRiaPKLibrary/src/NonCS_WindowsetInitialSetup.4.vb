' Supplies the overridable defaulting and forecasting steps for setting up a windowset. These are
' layout, dimension and question defaulting for windowsets, window groups and windows, plus
' per-cell forecasts of series, product type and shape. The dimension and window question
' defaulting methods first give each dimension or question a compare tolerance of 0.0001, then
' fill in answers marked as answered by the system. Forecast methods take 1-based row and column
' indexes and throw a standard PK error when either falls outside NumberHigh or NumberWide. The
' GetAll functions size zero-based arrays from those counts and call the single-cell forecast once
' per cell. The Boolean overloads of window defaulting recurse so that a window is handled before
' its sub-units.
Option Explicit On
Option Strict Off
Imports WeltaRia.PKLibrary.SharedLibrary
Imports System.Text.RegularExpressions
Imports System.Xml.XPath
Imports System.Reflection
Imports System.Environment
Imports System.Security
Partial Public Class NonCS_WindowsetInitialSetup
      Inherits VSAPKLibrary

''' <summary>
''' For a Bay configuration the "Number Wide" layout question is hidden. Other configurations, or a
''' Bay windowset with no such question, are left unchanged.
''' </summary>
Public Overridable Sub LayoutQuestionDefaulting(windowset As WeltaRia.AWindowset)
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<LayoutQuestionDefaulting>  Began Layout Question Defaulting")

    If windowset.ProductConfiguration = ProductConfigurations.Bay Then
      Dim numberWideQues As Question = windowset.LayoutQuestions("Number Wide")
      If Not numberWideQues Is Nothing Then
        numberWideQues.Visible = False
      End If
    End If

  End Sub

Public Overridable Sub WindowGroupDimensionDefaulting(SourceWindowGroup As AWindowGroup)
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<WindowGroupDimensionDefaulting>  Began Window Group Dimension Defaulting")

    ' Only the tolerance is set here; no dimension answers are changed for a window group.
    For Each dim1 As Dimension In SourceWindowGroup.Dimensions
      dim1.CompareValueTolerance = 0.0001
    Next

  End Sub

Public Overridable Sub WindowsetDimensionDefaulting(windowset As WeltaRia.AWindowset)
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<WindowsetDimensionDefaulting>  Began Windowset Dimension Defaulting")

    ' Every windowset dimension compares values within 0.0001, so near-equal floating answers
    ' count as equal.
    For Each dim1 As Dimension In windowset.Dimensions
      dim1.CompareValueTolerance = 0.0001
    Next

    ' Spandrel stacking forces "Call Width" to -99 on each window that has that dimension and
    ' turns GrowSize off, whatever was answered before.
    If windowset.StackingType = StackingTypes.Spandrel Then
      For Each window As Window In windowset.Windows
        If SharedLibrary.QnAHelpers.DimensionExists(window, "Call Width") Then
          SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(window.Dimensions("Call Width"), -99)
        End If
      Next
      windowset.GrowSize = False
    Else
      ' Each flag stays False unless some window has at least one visible answer for that
      ' dimension. A single window with a visible "Call Height" answer is enough to set GrowSize.
      Dim callHeightAnswered As Boolean
      Dim callWidthAnswered As Boolean

      For Each window As Window In windowset.Windows
        If SharedLibrary.QnAHelpers.DimensionExists(window, "Call Width") Then
          If window.Dimensions("Call Width").Answers.GetVisibleAnswers.Count > 0 Then
            callWidthAnswered = True
          End If
        End If

        If SharedLibrary.QnAHelpers.DimensionExists(window, "Call Height") Then
          If window.Dimensions("Call Height").Answers.GetVisibleAnswers.Count > 0 Then
            callHeightAnswered = True
          End If
        End If
      Next

      ' GrowSize is True when any call dimension has visible answers or UseEdsAdp reports True;
      ' otherwise it is False.
      If callWidthAnswered Or callHeightAnswered Then
        windowset.GrowSize = True
      ElseIf UseEdsAdp(windowset) Then
        windowset.GrowSize = True
      Else
        windowset.GrowSize = False
      End If
    End If

    ' Runs after GrowSize is decided, for spandrel and non-spandrel windowsets alike.
    SetCornerUnitWindowLocations(windowset)
  End Sub

''' <summary>
''' Does nothing in this class; being Overridable, a subclass can supply the behavior.
''' </summary>
Public Overridable Sub MullCopyWindowsetSetup(Params As WeltaRia.MullCopyWindowsetParameters)

  End Sub

Public Overridable Sub WindowDimensionDefaulting(window As WeltaRia.AWindow)
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<WindowDimensionDefaulting>  Began Window Dimension Defaulting")

    ' Same 0.0001 tolerance as the windowset and window group dimensions, so comparisons behave
    ' alike at every level.
    For Each dim1 As Dimension In window.Dimensions
      dim1.CompareValueTolerance = 0.0001
    Next

    'set the sash split to the correct "even" value if only one sash split dimension exist
    'must be done before module dimension named "Sash 1 ... n Height" are defaulted
    If Not IsNothing(window.Dimensions("Sash Split")) Then
      ' Stays Nothing for product types outside both Case groups. In that case the "Sash Split"
      ' answer is not touched.
      Dim veSashAns As Answer = Nothing
      Select Case window.ProductType
        Case ProductTypes.SlidingDoor, ProductTypes.SlidingWindow, ProductTypes.Folding, ProductTypes.ComXpandAwning, ProductTypes.TSDR, ProductTypes.SlidingDoorPatio, ProductTypes.MultiSlideDoor
          ' These product types look up the 0.5 answer of "Sash Split". The BiFold and Entrance
          ' group looks up 0.33333334, which is one third as a Single.
          veSashAns = SharedLibrary.QnAHelpers.GetDimensionAnswer(window.Dimensions("Sash Split"), 0.5)
        Case ProductTypes.BiFoldDoor, ProductTypes.Entrance
          veSashAns = SharedLibrary.QnAHelpers.GetDimensionAnswer(window.Dimensions("Sash Split"), 0.33333334)
      End Select
      ' GetDimensionAnswer may find no answer with that value. Only a found answer is made current
      ' and logged with a detailed report.
      If Not IsNothing(veSashAns) Then
        SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(window.Dimensions("Sash Split"), veSashAns)
        Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<WindowDimensionDefaulting>  Sash Split dimension (Sash Split) was defaulted to assumed even split answer", WeltaRia.PKLibrary.SharedLibrary.StatusReportingHelpers.GenerateDetailedAnswerReport(veSashAns))
      End If
    End If

    ' Sub-unit types outside this list skip the bottom-panel, bottom-rail and glass-height
    ' defaults entirely.
    Select Case window.SubUnitType
      Case SubUnitTypes.NoSub, SubUnitTypes.SashSub, SubUnitTypes.SashSidelite, _
        SubUnitTypes.FixedSidelite, SubUnitTypes.SideliteFixedSashSidelite
        ' Starts at 6.25, or 4.25 for the three sidelite types. For example, a SashSidelite with
        ' no answered header height ends with 4.25 for both its bottom panel and its bottom rail.
        Dim bottomPanelHeight As Single = 6.25
        If window.SubUnitType = SubUnitTypes.SashSidelite Or window.SubUnitType = SubUnitTypes.FixedSidelite Or window.SubUnitType = SubUnitTypes.SideliteFixedSashSidelite Then
          bottomPanelHeight = 4.25
        End If

        'if the header height (or the like) has been answered default the bottom panel height 
        '  to that minus glass height
        Dim headerHeightDim As Dimension = window.Dimensions.FindByType(MeasurementTypes.TransomHeight)
        ' When the header dimension has no current answer, the shared validation runs first so
        ' that one may be assigned. A positive answer then replaces the default with the header
        ' dimension's Value as is.
        If Not IsNothing(headerHeightDim) Then
          If IsNothing(headerHeightDim.CurrentAnswer) Then SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(headerHeightDim, DataAccess.IsNomenclatureBrand)
          If Not IsNothing(headerHeightDim.CurrentAnswer) AndAlso headerHeightDim.CurrentAnswer.FloatValue > 0 Then
            bottomPanelHeight = headerHeightDim.Value
          End If
        End If

        Dim bottomPanelHeightDim As Dimension = window.Dimensions.FindByType(MeasurementTypes.BottomPanelHeight)
        ' The bottom panel height is always overwritten and marked as answered by System, even
        ' when it already held a value.
        If Not IsNothing(bottomPanelHeightDim) Then
          bottomPanelHeightDim.SetValueAndAnsweredBy(bottomPanelHeight, AnsweredBy.System)
        End If

        ' SashSub and SashSidelite default the bottom rail height. The other listed types default
        ' the glass height. Either target is changed only when its Value is zero or negative, so
        ' an existing positive value is kept.
        If window.SubUnitType = SubUnitTypes.SashSub Or window.SubUnitType = SubUnitTypes.SashSidelite Then
          Dim sashBottomRailDimension As Dimension = window.Dimensions.FindByType(MeasurementTypes.BotRailHeight)
          If Not IsNothing(sashBottomRailDimension) Then
            If sashBottomRailDimension.Value <= 0 Then
              sashBottomRailDimension.Value = bottomPanelHeight
            End If
          End If
        Else 'fixed /atrium sidelites default the glass height for sash or fixed sidelite
          Dim glassHeightDimension As Dimension = window.Dimensions.FindByType(MeasurementTypes.GlassHeight)
          If Not IsNothing(glassHeightDimension) Then
            If glassHeightDimension.Value <= 0 Then
              glassHeightDimension.Value = bottomPanelHeight
            End If
          End If
        End If
    End Select

  End Sub

''' <summary>
''' Does nothing in this class; being Overridable, a subclass can supply the behavior.
''' </summary>
Public Overridable Sub MullCopyWindowSetup(Params As WeltaRia.MullCopyWindowParameters)

  End Sub

''' <summary>
''' Always returns False here, so copy-and-mull of a window is not offered unless a subclass
''' overrides it.
''' </summary>
Public Overridable Function CanMullAndCopyWindow(Params As WeltaRia.CanWindowBeCopiedParameters) As Boolean
    Return False
  End Function

Public Overridable Sub SyncWindowsetAlignmentData(sourceWindowset As AWindowset, targetWindowset As AWindowset)

  End Sub

''' <summary>
''' Always returns False here, so copy-and-mull of a single unit is not enabled unless a subclass
''' overrides it.
''' </summary>
Public Overridable Function EnableCopyAndMullSingleUnit(param As EnableCopyAndMullSingleUnitParams) As Boolean
    Return False
  End Function

''' <summary>
''' A selected windowset takes priority over a selected window's parent windowset. If neither is
''' set, WindowsetIDToUse is left as the caller passed it.
''' </summary>
Public Overridable Sub GetWindowsetIDForCopyAndMullSingleUnit(param As GetWindowsetIDForCopyAndMullSingleUnitParams)
    If Not param.SelectedWindowSet Is Nothing Then
      param.WindowsetIDToUse = param.SelectedWindowSet.WSID
    ElseIf Not param.SelectedWindow Is Nothing Then
      param.WindowsetIDToUse = param.SelectedWindow.ParentWindowset.WSID
    End If
  End Sub

''' <summary>
''' Defaults the window first, then walks its sub-units depth first, passing DefaultSubUnits down so
''' every nested level is covered. With False, only the window itself is defaulted.
''' </summary>
Public Overridable Sub WindowDimensionDefaulting(window As WeltaRia.AWindow, DefaultSubUnits As Boolean)
    WindowDimensionDefaulting(window)
    If DefaultSubUnits Then
      For Each subWindow As WeltaRia.AWindow In window.SubUnits
        WindowDimensionDefaulting(subWindow, DefaultSubUnits)
      Next
    End If
  End Sub

Public Overridable Sub WindowQuestionDefaulting(window As WeltaRia.AWindow)
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<WindowQuestionDefaulting>  Began Window Question Defaulting")

    ' Every question in every group gets the 0.0001 compare tolerance.
    For Each quesGroup As QuestionGroup In window.QuestionGroups
      For Each ques As Question In quesGroup.Questions
        ques.CompareValueTolerance = 0.0001
      Next
    Next
    'safeguard to make sure that if the combination operation question has no
    '  none-custom answers that have been answered when the windowset is qualified,
    '  then force the custom answer
    If Not window.IsSubUnit Then
      If (Not window.ParentWindowset Is Nothing) Then
        If window.ParentWindowset.NumberWide > 1 Then
          Dim comboQues As Question = window.QuestionGroups.FindQuestion("Combination Operation / Venting")
          If Not comboQues Is Nothing Then
            ' Runs the combo-operation answer filtering through the library class dispatcher
            ' before the loop, so the Visible flags read below are those left after that call.
            LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "ComboOperation_AnswerFiltering", New Object() {window, window.ParentWindowset})
            Dim noneNonCustomAnswered As Boolean = False
            ' The flag becomes True at the first visible answer that is neither "Custom" nor
            ' blank. If no such answer exists, "Custom" is made current as answered by System.
            For Each singleAnswer As Answer In comboQues.Answers
              If singleAnswer.Visible AndAlso singleAnswer.BackendName <> "Custom" AndAlso Not singleAnswer.IsBlankAnswer Then
                noneNonCustomAnswered = True
                Exit For
              End If
            Next
            If noneNonCustomAnswered = False Then
              comboQues.SetCurrentAnswerByAnswerNameAndAnsweredBy("Custom", AnsweredBy.System)
            End If
          End If
        End If
      End If
    End If
  End Sub

''' <summary>
''' Same recursion as the dimension overload: the window first, then each sub-unit with the flag
''' passed on.
''' </summary>
Public Overridable Sub WindowQuestionDefaulting(window As WeltaRia.AWindow, DefaultSubUnits As Boolean)
    WindowQuestionDefaulting(window)
    If DefaultSubUnits Then
      For Each subWindow As WeltaRia.AWindow In window.SubUnits
        WindowQuestionDefaulting(subWindow, DefaultSubUnits)
      Next
    End If
  End Sub

Public Overridable Sub GrilleAppDefaulting(SourceGrilleApp As AGrilleApp)
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<GrilleAppInitialize -> GrilleAppDefaulting>  Began Grille App Defaulting")

  End Sub

Public Overridable Sub GetOverrideDimensionAnswerMapping(Parameters As WeltaRia.OverrideMappingDimensionAnswerParameters)

  End Sub

''' <summary>
''' Row and column are 1-based. Any in-bounds cell returns the windowset's own SeriesID with the
''' name "Testing", and an out-of-bounds index throws before the result is logged.
''' </summary>
Public Overridable Function GetForecastedWindowSeries(windowset As AWindowset, RowIndex As Integer, ColumnIndex As Integer) As ForecastedWindowSeriesInformation
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowSeries>  Began Series Forecasting")

    Dim info As ForecastedWindowSeriesInformation
    If RowIndex >= 1 And RowIndex <= windowset.NumberHigh Then
      If ColumnIndex >= 1 And ColumnIndex <= windowset.NumberWide Then
        info = New ForecastedWindowSeriesInformation(windowset.SeriesID, "Testing")
      Else
        Throw GenerateStandardPKError("The specified column index was not within the bounds of the windowset")
      End If
    Else
      Throw GenerateStandardPKError("The specified row index was not within the bounds of the windowset")
    End If
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowSeries>  Forecasting returned series ID " & info.ID)

    Return info
  End Function

''' <summary>
''' The array is sized NumberHigh by NumberWide with zero-based indexes, and each index is shifted
''' by one for the 1-based forecast. For example, 2 high and 3 wide fills info(0..1, 0..2) from
''' calls with rows 1..2 and columns 1..3.
''' </summary>
Public Function GetAllWindowSeriesForecasts(windowset As AWindowset) As ForecastedWindowSeriesInformation(,)
    Dim info(windowset.NumberHigh - 1, windowset.NumberWide - 1) As ForecastedWindowSeriesInformation

    For highIndex As Integer = 0 To UBound(info, 1)
      For wideIndex As Integer = 0 To UBound(info, 2)
        info(highIndex, wideIndex) = GetForecastedWindowSeries(windowset, highIndex + 1, wideIndex + 1)
      Next
    Next

    Return info
  End Function

''' <summary>
''' Left is returned for a Nothing windowset, a missing question or a missing answer. Only a current
''' answer whose backend name is "Right" gives Right.
''' </summary>
Public Overridable Function GetDefaultSidelightLocation(SourceWindowset As AWindowset) As SidelightLocation
    Dim defaultSidelightLocation As SidelightLocation = SidelightLocation.Left 'default to the assumption that the sidelight is on the left hand side

    If SourceWindowset Is Nothing Then Return defaultSidelightLocation

    Dim sideliteMullingLocationQuestion As Question = SourceWindowset.LayoutQuestions("Sidelite Mulling Location")

    If Not sideliteMullingLocationQuestion Is Nothing AndAlso
     Not sideliteMullingLocationQuestion.CurrentAnswer Is Nothing Then
      Select Case sideliteMullingLocationQuestion.CurrentAnswerBackendName
        Case "Right"
          defaultSidelightLocation = SidelightLocation.Right
      End Select
    End If

    Return defaultSidelightLocation
  End Function

''' <summary>
''' Used for the last row when the EDS door-with-transom layout applies; always Fixed unless
''' overridden.
''' </summary>
Public Overridable Function GetDefaultEntryDoorTransomProductType(sourceWindowset As AWindowset) As ProductTypes
    Return ProductTypes.Fixed
  End Function

''' <summary>
''' Each cell starts from the windowset's product type. Only the first row's end columns, or the
''' last row of an EDS door-with-transom layout, can be changed.
''' </summary>
Public Overridable Function GetForecastedWindowProductType(windowset As AWindowset, RowIndex As Integer, ColumnIndex As Integer) As ProductTypes
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowProductType>  Began Product Type Forecasting")

    Dim productType As ProductTypes

    If RowIndex >= 1 And RowIndex <= windowset.NumberHigh Then
      If ColumnIndex >= 1 And ColumnIndex <= windowset.NumberWide Then
        productType = windowset.ProductType

        If RowIndex = 1 Then
          ' SideliteMulled changes both ends of row 1. With NumberWide 3, columns 1 and 3 get the
          ' sidelite product type and column 2 keeps the windowset's type.
          If windowset.ProductConfiguration = ProductConfigurations.SideliteMulled Then
            If ColumnIndex = 1 Or ColumnIndex = windowset.NumberWide Then
              productType = GetSideliteProductType(windowset.ProductType)
            End If
          ElseIf windowset.ProductConfiguration = ProductConfigurations.DoorSideliteMulled Then
            If GetDefaultSidelightLocation(windowset) = SidelightLocation.Left Then
              If ColumnIndex = 1 Then
                productType = GetSideliteProductType(windowset.ProductType)
              End If
            Else
              If ColumnIndex = windowset.NumberWide Then
                productType = GetSideliteProductType(windowset.ProductType)
              End If
            End If
          End If
        ElseIf UseEdsAdpDoorWithTransom(windowset) AndAlso RowIndex = windowset.NumberHigh Then
          productType = GetDefaultEntryDoorTransomProductType(windowset)
        End If
      Else
        Throw GenerateStandardPKError("The specified column index was not within the bounds of the windowset")
      End If
    Else
      Throw GenerateStandardPKError("The specified row index was not within the bounds of the windowset")
    End If
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowProductType>  Forecasting returned product type of " & productType.ToString)

    Return productType
  End Function

''' <summary>
''' Same zero-based-to-1-based walk as the series forecasts, one product-type forecast per cell.
''' </summary>
Public Function GetAllWindowProductTypeForecasts(windowset As AWindowset) As ProductTypes(,)
    Dim productTypes(windowset.NumberHigh - 1, windowset.NumberWide - 1) As ProductTypes

    For highIndex As Integer = 0 To UBound(productTypes, 1)
      For wideIndex As Integer = 0 To UBound(productTypes, 2)
        productTypes(highIndex, wideIndex) = GetForecastedWindowProductType(windowset, highIndex + 1, wideIndex + 1)
      Next
    Next

    Return productTypes
  End Function

Public Function GetAllWindowShapeForecasts(windowset As AWindowset) As ForecastedWindowShapeInformation(,)
    Dim shapeInfos(windowset.NumberHigh - 1, windowset.NumberWide - 1) As ForecastedWindowShapeInformation
    ' A linked Look takes priority over the EDS transom and standard shape forecasts for every
    ' cell.
    Dim linkedToLook As Boolean = Not windowset.Look Is Nothing

    For highIndex As Integer = 0 To UBound(shapeInfos, 1)
      For wideIndex As Integer = 0 To UBound(shapeInfos, 2)

        If linkedToLook Then
          ' Only columns that the Look's row actually has are forecast. With a Look row of 2
          ' windows in a 3-wide array, entry (row, 2) stays Nothing, so callers must allow Nothing
          ' entries.
          If windowset.Look.BaseLooks.Item(highIndex).WindowsCount > wideIndex Then
            shapeInfos(highIndex, wideIndex) = GetForecastedWindowShapeLook(windowset, windowset.Look, highIndex + 1, wideIndex + 1)
          End If
        ElseIf UseEdsAdpDoorWithTransom(windowset) Then
          shapeInfos(highIndex, wideIndex) = GetForecastedWindowShapeEDSTransom(windowset, highIndex + 1, wideIndex + 1)
        Else
          shapeInfos(highIndex, wideIndex) = GetForecastedWindowShape(windowset, highIndex + 1, wideIndex + 1)
        End If
      Next
    Next

    Return shapeInfos
  End Function

''' <summary>
''' Column positions are measured against a row width that can be narrower than NumberWide. Only the
''' last row keeps the windowset's shape; lower rows are forced to Standard.
''' </summary>
Public Overridable Function GetForecastedWindowShapeEDSTransom(windowset As AWindowset, RowIndex As Integer, ColumnIndex As Integer) As ForecastedWindowShapeInformation
    Dim numberWide As Integer = 1

    'Called before the layout has been applied. Base the total window count on the first row.
    'Any window above the current row should be referenced against the number wide 
    '  of the first row otherwise base the wide of the current row on the first row
    If RowIndex > 1 Then
      numberWide = GetEdsTransomNumberWide(windowset)
    Else
      numberWide = GetWideHighFromLayoutQuestion(windowset, StandardLayoutQuestionTypes.Wide)
    End If

    'If the entry transom
    If ColumnIndex > numberWide AndAlso ColumnIndex <= windowset.NumberWide Then
      ColumnIndex = numberWide
    End If

    Dim shape = windowset.Shape

    If RowIndex < windowset.NumberHigh Then
      shape = WindowTypes.Standard
    End If

    ' Location and facing are worked out from the possibly mapped column before the bounds check
    ' runs.
    Dim windowLocation As StandardWindowLocations = GetRowForecastedWindowLocation(ColumnIndex, numberWide)
    Dim facing As FacingTypes = GetForecastedShapeFacing(windowset.Facing, numberWide, shape, ColumnIndex)

    Dim info As ForecastedWindowShapeInformation
    If RowIndex >= 1 And RowIndex <= windowset.NumberHigh Then
      If ColumnIndex >= 1 And ColumnIndex <= windowset.NumberWide Then
        info = GetForecastedShapeFromDetails(shape, windowLocation, facing, windowset.ProductConfiguration)
      Else
        Throw GenerateStandardPKError(String.Format("The specified {0} index of {1} was not within the bounds of the windowset", "Column", ColumnIndex))
      End If
    Else
      Throw GenerateStandardPKError(String.Format("The specified {0} index of {1} was not within the bounds of the windowset", "Row", RowIndex))
    End If

    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowShape>  Forecasting returned shape of " & info.Shape.ToString)
    Return info
  End Function

''' <summary>
''' Location defaults to Middle and is refined by configuration. Facing comes from the windowset
''' facing, width, shape and column.
''' </summary>
Public Overridable Function GetForecastedWindowShape(windowset As AWindowset, RowIndex As Integer, ColumnIndex As Integer) As ForecastedWindowShapeInformation
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowShape>  Began Shape Forecasting")

    Dim info As New ForecastedWindowShapeInformation
    Dim windowLocation As StandardWindowLocations = StandardWindowLocations.Middle
    Dim facing As FacingTypes = windowset.Facing
    Dim shape = windowset.Shape

    ' Skywall passes the ordinary row location to SkywallUnit, which returns the location used.
    If windowset.ProductConfiguration = productConfigurations.Skywall Then
      windowLocation = SkywallUnit.ForcastedWindowLocation(windowset, RowIndex, ColumnIndex, GetRowForecastedWindowLocation(ColumnIndex, windowset.NumberWide))
    Else
      If windowset.NumberWide > 1 Then
        windowLocation = GetRowForecastedWindowLocation(ColumnIndex, windowset.NumberWide)

        ' In a multi-wide SideliteMulled layout, rows after the first become MiddleWithout
        ' whatever their column.
        If windowset.ProductConfiguration = productConfigurations.SideliteMulled Then
          If RowIndex > 1 Then
            windowLocation = StandardWindowLocations.MiddleWithout
          End If
        End If

      Else
        ' A single-wide Stack makes the last row (RowIndex = NumberHigh) MiddleWithout and every
        ' other row Middle. Other single-wide configurations keep Middle.
        If windowset.ProductConfiguration = productConfigurations.Stack Then
          Select Case RowIndex
            Case windowset.NumberHigh
              windowLocation = StandardWindowLocations.MiddleWithout
            Case Else
              windowLocation = StandardWindowLocations.Middle
          End Select
        End If
      End If
    End If

    facing = GetForecastedShapeFacing(windowset.Facing, windowset.NumberWide, shape, ColumnIndex)

    ' Bounds are checked only after location and facing are computed, so an out-of-range index
    ' still reaches those helpers before the error is thrown.
    If RowIndex >= 1 And RowIndex <= windowset.NumberHigh Then
      If ColumnIndex >= 1 And ColumnIndex <= windowset.NumberWide Then
        info = GetForecastedShapeFromDetails(shape, windowLocation, facing, windowset.ProductConfiguration)
      Else
        Throw GenerateStandardPKError(String.Format("The specified {0} index of {1} was not within the bounds of the windowset", "Column", ColumnIndex))
      End If
    Else
      Throw GenerateStandardPKError(String.Format("The specified {0} index of {1} was not within the bounds of the windowset", "Row", RowIndex))
    End If
    Call WeltaRia.PKLibrary.StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowShape>  Forecasting returned shape of " & info.Shape.ToString)
    Return info
  End Function


End Class
