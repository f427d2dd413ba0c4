' Shared calculation and lookup helpers for window pricing, split across a partial class that
' extends VSAPKLibrary. Diagonal and united-inch routines apply a pre-rounding step to each input
' and a post-rounding step to the result, and most hand the work to VSALibrary after casting the
' local rounding and dimension-set enums. The window-group size overloads walk up from a wrapping,
' window set or window to the parent group and yield zero whenever a link is missing. Other
' helpers create logged exceptions for callers to throw, read attributes with fallback defaults,
' indent text, and classify a pane's position by its sorted start coordinates.
Option Strict On
Imports WeltaRia
Imports WeltaRia.PK1591
Imports System.Globalization
Imports System.Math

Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary
#Region "General Custom Calculation Routines"
    ''' <summary>
    ''' Computes united inches for a frame as rounded width plus rounded height, where the height
    ''' excludes a visible "Frame Short Side" dimension. Each side is pre-rounded separately before
    ''' the sum is post-rounded. For example, width 36, height 48 and a visible short side of 12
    ''' give 36 + 36 = 72 before the final rounding. Shapes that are not united-inch return 0.
    ''' </summary>
    Public Shared Function CalculateRadiusUnitedInchFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim calcValue As Single = 0.0
        Dim gS As GeneralShapeTypes

        gS = GetGeneralShape(unit.Shape)

        If gS = GeneralShapeTypes.UnitedInch Then
            Dim h, w As Single

            w = Round(unit.Width, PreRoundPrecision, PreRoundDir)

            h = unit.Height
            ' A missing or hidden short-side dimension leaves the full height in use.
            Dim thisDim As Dimension = unit.Dimensions("Frame Short Side")
            If (Not thisDim Is Nothing) AndAlso (thisDim.Visible) Then
                h -= thisDim.Value
            End If
            h = Round(h, PreRoundPrecision, PreRoundDir)

            calcValue = Round(w + h, PostRoundPrecision, PostRoundDir)
        End If

        Return calcValue
    End Function
    ''' <summary>
    ''' The glass argument is not forwarded, because Nothing goes in its place, and a Nothing unit
    ''' returns 0. CType between enum types converts by underlying value, so DimensionSets and
    ''' PricingVariableDimensions must keep matching numeric members, and so must the two rounding
    ''' enums.
    ''' </summary>
    Public Shared Function CalculateDiagonal(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim calcValue As Single = 0

        If (Not unit Is Nothing) Then
            calcValue = VSALibrary.CalculateDiagonalStandardLogic(unit.ParentCommon, unit, Nothing, CType(dimset, PricingVariableDimensions), CType(PreRoundDir, RoundingDirectionsApplication), PreRoundPrecision, CType(PostRoundDir, RoundingDirectionsApplication), PostRoundPrecision)
        End If

        Return calcValue
    End Function
    Public Shared Function CalculateDiagonalGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateDiagonalGlass(glass, CType(PreRoundDir, RoundingDirectionsApplication), PreRoundPrecision, CType(PostRoundDir, RoundingDirectionsApplication), PostRoundPrecision)
    End Function
    Public Shared Function CalculateDiagonalFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateDiagonalFrame(unit, CType(PreRoundDir, RoundingDirectionsApplication), PreRoundPrecision, CType(PostRoundDir, RoundingDirectionsApplication), PostRoundPrecision)
    End Function
    ''' <summary>
    ''' Takes the diagonal of the overall group rectangle resolved from m_common. When no group can
    ''' be found, width and height stay 0, so the diagonal is computed from 0 by 0.
    ''' </summary>
    Public Shared Function CalculateDiagonalWindowGroup(ByVal m_common As MIREVELCommon, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim width As Single = 0.0
        Dim height As Single = 0.0
        GetWindowGroupDimensions(m_common, width, height)
        Return VSALibrary.CalculateDiagonalGeneral(width, height, CType(PreRoundDir, RoundingDirectionsApplication), PreRoundPrecision, CType(PostRoundDir, RoundingDirectionsApplication), PostRoundPrecision)
    End Function
    Public Shared Function CalculateDiagonalSash(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateDiagonalSash(unit, CType(PreRoundDir, RoundingDirectionsApplication), PreRoundPrecision, CType(PostRoundDir, RoundingDirectionsApplication), PostRoundPrecision)
    End Function

    Public Shared Function CalculateOtherCustomCalculation(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single
        Return 0.0
    End Function
#End Region
#Region "Window Group / Window Set Dimension Specific Calculations"
    ''' <summary>
    ''' Each width overload below resolves one level up the chain (window to window set to group, or
    ''' wrapping to its first window set) and returns 0 as soon as a link is Nothing. The
    ''' AWindowGroup overload does the measuring.
    ''' </summary>
    Public Shared Function GetWindowGroupWidth(ByVal m_common As MIREVELCommon) As Single
        Dim width As Single = 0.0
        Dim height As Single = 0.0
        GetWindowGroupDimensions(m_common, width, height)
        Return width
    End Function
    Public Shared Function GetWindowGroupWidth(ByVal SourceWindow As AWindow) As Single
        Dim Result As Single = 0.0
        If (Not SourceWindow Is Nothing) AndAlso ((Not SourceWindow.ParentWindowset Is Nothing)) Then
            Result = GetWindowGroupWidth(SourceWindow.ParentWindowset)
        End If
        Return Result
    End Function
    ''' <summary>
    ''' A window set with no parent group still gives 0, because the AWindowGroup overload checks
    ''' for Nothing itself.
    ''' </summary>
    Public Shared Function GetWindowGroupWidth(ByVal SourceWindowSet As AWindowset) As Single
        Dim Result As Single = 0.0
        If (Not SourceWindowSet Is Nothing) Then
            Result = GetWindowGroupWidth(SourceWindowSet.ParentWindowGroup)
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Only the first window set of the wrapping is consulted, and an empty wrapping gives 0.
    ''' </summary>
    Public Shared Function GetWindowGroupWidth(ByVal SourceWrapping As MIREVELWrapping) As Single
        Dim Result As Single = 0.0
        If (Not SourceWrapping Is Nothing) AndAlso (SourceWrapping.WindowSets.Count > 0) Then
            Result = GetWindowGroupWidth(SourceWrapping.WindowSets(0))
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Reads both dimensions and discards the height.
    ''' </summary>
    Public Shared Function GetWindowGroupWidth(ByVal SourceWindowGroup As AWindowGroup) As Single
        Dim width As Single = 0.0
        Dim height As Single = 0.0
        If (Not SourceWindowGroup Is Nothing) Then
            GetWindowGroupDimensions(SourceWindowGroup, width, height)
        End If
        Return width
    End Function

    ''' <summary>
    ''' The height overloads mirror the width chain and fall back to 0 in the same way.
    ''' </summary>
    Public Shared Function GetWindowGroupHeight(ByVal m_common As MIREVELCommon) As Single
        Dim width As Single = 0.0
        Dim height As Single = 0.0
        GetWindowGroupDimensions(m_common, width, height)
        Return height
    End Function
    Public Shared Function GetWindowGroupHeight(ByVal SourceWindow As AWindow) As Single
        Dim Result As Single = 0.0
        If ((Not SourceWindow Is Nothing) AndAlso (Not SourceWindow.ParentWindowset Is Nothing)) Then
            Result = GetWindowGroupHeight(SourceWindow.ParentWindowset)
        End If
        Return Result
    End Function
    Public Shared Function GetWindowGroupHeight(ByVal SourceWindowSet As AWindowset) As Single
        Dim Result As Single = 0.0
        If ((Not SourceWindowSet Is Nothing) AndAlso (Not SourceWindowSet.ParentWindowGroup Is Nothing)) Then
            Result = GetWindowGroupHeight(SourceWindowSet.ParentWindowGroup)
        End If
        Return Result
    End Function
    Public Shared Function GetWindowGroupHeight(ByVal SourceWrapping As MIREVELWrapping) As Single
        Dim Result As Single = 0.0
        If (Not SourceWrapping Is Nothing) AndAlso (SourceWrapping.WindowSets.Count > 0) Then
            Result = GetWindowGroupHeight(SourceWrapping.WindowSets(0))
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Reads both dimensions and discards the width.
    ''' </summary>
    Public Shared Function GetWindowGroupHeight(ByVal SourceWindowGroup As AWindowGroup) As Single
        Dim width As Single = 0.0
        Dim height As Single = 0.0
        If (Not SourceWindowGroup Is Nothing) Then
            GetWindowGroupDimensions(SourceWindowGroup, width, height)
        End If
        Return height
    End Function

    ''' <summary>
    ''' Resolves the group from m_common, which may give Nothing, and lets the group overload zero
    ''' the outputs in that case.
    ''' </summary>
    Public Shared Sub GetWindowGroupDimensions(ByVal m_common As MIREVELCommon, ByRef fWidth As Single, ByRef fHeight As Single)
        Dim SourceWindowGroup As AWindowGroup
        SourceWindowGroup = GetWindowGroup(m_common)
        GetWindowGroupDimensions(SourceWindowGroup, fWidth, fHeight)
    End Sub
    ''' <summary>
    ''' Both ByRef outputs are overwritten on the Nothing branch, so whatever the caller passed in
    ''' does not leak through when no group exists.
    ''' </summary>
    Public Shared Sub GetWindowGroupDimensions(ByVal SourceWindowGroup As AWindowGroup, ByRef fWidth As Single, ByRef fHeight As Single)
        If (Not SourceWindowGroup Is Nothing) Then
            WindowGroup.GetOverallDimensions(SourceWindowGroup, True, True, fWidth, fHeight)
        Else
            fWidth = 0.0
            fHeight = 0.0
        End If
    End Sub
    ''' <summary>
    ''' Window sets take precedence. The first window's set is tried only when m_common has no
    ''' window sets at all, so a first window set without a parent group returns Nothing rather than
    ''' falling back to the windows. Nothing is also returned for a Nothing m_common, for two empty
    ''' lists, or when the first window has no window set.
    ''' </summary>
    Public Shared Function GetWindowGroup(ByVal m_common As MIREVELCommon) As AWindowGroup
        Dim SourceWindowGroup As AWindowGroup = Nothing
        If (Not m_common Is Nothing) Then
            If (m_common.WindowSets.Count <> 0) Then
                SourceWindowGroup = m_common.WindowSets(0).ParentWindowGroup
            ElseIf (m_common.Windows.Count <> 0) Then
                If (Not m_common.Windows(0).ParentWindowset Is Nothing) Then
                    SourceWindowGroup = m_common.Windows(0).ParentWindowset.ParentWindowGroup
                End If
            End If
        End If
        Return SourceWindowGroup
    End Function
#End Region
#Region "Rounding Routines"
    '###############################################
    '##  Rounding Routines
    '###############################################
    Public Shared Shadows Function Round(ByVal Input As Single, ByVal Precision As Single, ByVal Dir As RoundingDirections) As Single
        Return CSng(CommonFunctions.RoundWithDirection(Input, Precision, Dir))
    End Function
    Public Shared Shadows Function Round(ByVal Input As Single, ByVal Precision As Double, ByVal Dir As RoundingDirections) As Single
        ' The Double precision is narrowed to Single before the call, and the result is narrowed
        ' to Single again.
        Return CSng(CommonFunctions.RoundWithDirection(Input, CSng(Precision), Dir))
    End Function
    ''' <summary>
    ''' Keeps the whole calculation in Double with no narrowing.
    ''' </summary>
    Public Shared Shadows Function Round(ByVal Input As Double, ByVal Precision As Double, ByVal Dir As RoundingDirections) As Double
        Return CommonFunctions.RoundWithDirection(Input, Precision, Dir)
    End Function
#End Region
#Region "PKL_GENERAL\LOOK - DSC Component Dictionary Methods & Look Creation Methods"
    ''' <summary>
    ''' These four members are marked obsolete with the error flag set, so any reference to them
    ''' fails to compile. Their bodies only return constant values.
    ''' </summary>
    <Obsolete("Moved to PkLook", True)> _
    Public Shared Function LookWorkflowEnabled(ByVal sourceWindowset As AWindowset) As Boolean
        Return False

    End Function
    <Obsolete("Moved to PkLook", True)> _
     Public Shared Function GetBaseLookDimensions(ByVal sourceWindowset As AWindowset) As System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.Dictionary(Of String, Dimension))
        Return Nothing
    End Function
    <Obsolete("Moved to PkLook", True)> _
     Public Shared Function FillLookFromWindowset(ByVal sourceWindowset As AWindowset) As Boolean
        Return False

    End Function
    <Obsolete("Moved to PkLook", True)> _
     Public Shared Function FillLookFromWindowset(ByVal sourceWindowset As AWindowset, ByVal setWindowSizes As Boolean) As Boolean
        Return True

    End Function
#End Region
#Region "Generic Library Methods"
    ''' <summary>
    ''' Forwards the call to the library by numeric ID and passes the ParamArray through as a single
    ''' array. A Nothing library produces a logged CustomPKException that is thrown here.
    ''' </summary>
    Public Shared Sub RunPKLibraryRoutine(ByVal SourceLibrary As MIREVELLibrary, ByVal PKLibraryID As Integer, ByVal ClassName As String, ByVal RoutineName As String, ByVal ParamArray RoutineParameters() As Object)
        If (Not IsNothing(SourceLibrary)) Then
            SourceLibrary.RunPKLibraryClassFunction(PKLibraryID, ClassName, RoutineName, RoutineParameters)
        Else
            Throw GenerateStandardPKError("Library Object does not exists. This is required to call a PK Library routine.")
        End If
    End Sub
    ''' <summary>
    ''' Works the same way as the ID overload but looks the library up by name.
    ''' </summary>
    Public Shared Sub RunPKLibraryRoutine(ByVal SourceLibrary As MIREVELLibrary, ByVal PKLibraryName As String, ByVal ClassName As String, ByVal RoutineName As String, ByVal ParamArray RoutineParameters() As Object)
        If (Not IsNothing(SourceLibrary)) Then
            SourceLibrary.RunPKLibraryClassFunction(PKLibraryName, ClassName, RoutineName, RoutineParameters)
        Else
            Throw GenerateStandardPKError("Library Object does not exists. This is required to call a PK Library routine.")
        End If
    End Sub
#End Region
#Region "Misc Functions"
    ''' <summary>
    ''' Splits on CRLF, prefixes each line with IndentCount tabs and rejoins with CRLF. For example,
    ''' "a" &amp; vbCrLf &amp; "b" with count 2 becomes two tabs plus "a", then CRLF, then two tabs
    ''' plus "b". A count of zero or less leaves the lines unchanged. Lines separated by a bare LF
    ''' are treated as one line, and an empty source returns just the tabs.
    ''' </summary>
    Public Shared Function IndentTextBlock(ByVal SourceText As String, ByVal IndentCount As Integer) As String
        Dim LineCount As Integer = 0
        Dim sResult As String = ""
        Dim lines() As String = Split(SourceText, vbCrLf)
        For Each aLine As String In lines
            LineCount += 1
            Dim sTempString As String = ""
            For i As Integer = 1 To IndentCount
                sTempString &= vbTab
            Next
            sTempString &= aLine
            sResult &= sTempString
            ' Adds the separator only between lines, so no trailing CRLF appears after the last
            ' line.
            If LineCount <> lines.Length Then
                sResult &= vbCrLf
            End If

        Next
        Return sResult
    End Function
#End Region
#Region "Exception Handling Methods"
    ''' <summary>
    ''' Each factory writes the error log as soon as the exception is created and returns it without
    ''' throwing, so callers write Throw GenerateStandardPKError(...). Creating one without throwing
    ''' it still logs.
    ''' </summary>
    Public Shared Function GenerateStandardPKError() As CustomPKException
        Dim rval As New CustomPKException
        StatusLogging.WriteSimpleErrorLogMessage(rval)
        Return rval
    End Function
    Public Shared Function GenerateStandardPKError(ByVal SourceMessage As String) As CustomPKException
        Dim rval As New CustomPKException(SourceMessage)
        StatusLogging.WriteSimpleErrorLogMessage(rval)
        Return rval
    End Function
    Public Shared Function GenerateStandardPKError(ByVal SourceMessage As String, ByVal SourceInnerException As Exception) As CustomPKException
        Dim rval As New CustomPKException(SourceMessage, SourceInnerException)
        StatusLogging.WriteSimpleErrorLogMessage(rval)
        Return rval
    End Function
    ''' <summary>
    ''' Builds a message that quotes the method name and forwards it to the message overload, so the
    ''' log is written once there.
    ''' </summary>
    <Obsolete("Best practice is to include a message about what is wrong, rather than just the method name. Use the overload that takes a message string.")> _
    Public Shared Function GenerateStandardPKError(ByVal SourceMethod As Reflection.MethodBase) As CustomPKException
        Return GenerateStandardPKError("PK Error Encountered - Error occured in """ & SourceMethod.Name & """")
    End Function
    ''' <summary>
    ''' Wraps the inner exception with a message that quotes the method name, and logging again
    ''' happens in the delegated overload.
    ''' </summary>
    <Obsolete("Best practice is now to simply allow the original exception to be thrown without adding on the method name.")> _
    Public Shared Function GenerateStandardPKError(ByVal SourceMethod As Reflection.MethodBase, ByVal SourceInnerException As Exception) As CustomPKException
        Return GenerateStandardPKError("PK Error Encountered - Error occured in """ & SourceMethod.Name & """", SourceInnerException)
    End Function
#End Region
#Region "Attribute Retreival Helper Functions (and other misc. functions moved to Shared03 during partialization"
    ''' <summary>
    ''' Parses the looked-up text with the invariant culture, so "1.5" parses on any machine while
    ''' "1,5" does not. Empty or non-numeric text logs a warning and returns DefaultValue, which is
    ''' -1 unless given. A stored -1 therefore looks the same as a failed lookup.
    ''' </summary>
    Public Shared Function GetAttrFloatValue(ByVal window As AWindow, ByVal GroupNo As Integer, ByVal Attr1 As String, ByVal Attr2 As String, ByVal Attr3 As String, Optional ByVal DefaultValue As Single = -1) As Single
        Dim Result As String = window.LookupAttribute(GroupNo, Attr1, Attr2, Attr3)
        If Len(Result) > 0 Then
            Dim ResultVal As Single
            If Single.TryParse(Result, NumberStyles.Float, CultureInfo.InvariantCulture, ResultVal) Then
                Return ResultVal
            Else
                StatusLogging.WriteSimpleLogMessage("<GetAttrFloatValue> Value returned from attribute lookup was not a numeric value. Using default value " & DefaultValue.ToString & ".",
                                                    StatusReportingHelpers.GenerateAttributeLookupReport(GroupNo, Attr1, Attr2, Attr3),
                                                    StatusErrorLevels.Warning)
            End If
        Else
            StatusLogging.WriteSimpleLogMessage("<GetAttrFloatValue> Could not get value from attribute lookup. Using default value of " & DefaultValue.ToString & ".",
                                                StatusReportingHelpers.GenerateAttributeLookupReport(GroupNo, Attr1, Attr2, Attr3),
                                                StatusErrorLevels.Warning)
        End If
        Return DefaultValue
    End Function
    ''' <summary>
    ''' Returns any non-empty lookup text exactly as found, without trimming or validation. Only an
    ''' empty result logs a warning and returns the default.
    ''' </summary>
    Public Shared Function GetAttrStringValue(ByVal window As AWindow, ByVal GroupNo As Integer, ByVal Attr1 As String, ByVal Attr2 As String, ByVal Attr3 As String, Optional ByVal DefaultValue As String = "") As String
        Dim Result As String = window.LookupAttribute(GroupNo, Attr1, Attr2, Attr3)
        If Len(Result) > 0 Then
            Return Result
        Else
            StatusLogging.WriteSimpleLogMessage("<GetAttrStringValue> Could not get value from attribute lookup. Using default value of " & DefaultValue.ToString & ".",
                                StatusReportingHelpers.GenerateAttributeLookupReport(GroupNo, Attr1, Attr2, Attr3),
                                StatusErrorLevels.Warning)
            Return DefaultValue
        End If
    End Function
    ''' <summary>
    ''' Matches by reference identity. When no pane matches, the For loop ends with the index equal
    ''' to the count, so a pane missing from a three-pane window returns 3 and an empty collection
    ''' returns 0. Callers must range-check the result.
    ''' </summary>
    Public Shared Function GetGlassIndex(ByVal window As AWindow, ByVal SourceGlass As Glass) As Integer
        Dim iResult As Integer
        For iResult = 0 To window.glass.Count - 1
            If SourceGlass Is window.glass(iResult) Then Exit For
        Next
        Return iResult
    End Function
    ''' <summary>
    ''' Labels a pane by the rank of its start coordinate among all panes' coordinates, sorted
    ''' ascending. X and Y are ranked independently, and the product type decides which axis is
    ''' used. A listed product whose pane matches no handled rank keeps NotSpecified, while an
    ''' unlisted product gives Unknown.
    ''' </summary>
    Public Shared Function GetStandardGlassLocation(ByVal window As AWindow, ByVal oGlass As Glass) As SharedLibrary.GlassLocations
        Dim j As Integer
        Dim aryXPositions() As Single
        Dim aryYPositions() As Single
        Dim CurrentLocation As SharedLibrary.GlassLocations = SharedLibrary.GlassLocations.NotSpecified

        ' With no panes, ReDim to -1 creates empty arrays, UBound is -1 and every ranking loop is
        ' skipped.
        ReDim aryXPositions(window.glass.Count - 1)
        ReDim aryYPositions(window.glass.Count - 1)

        ' Comparisons below use exact Single equality, which works because these values are copied
        ' straight from the same pane objects.
        For j = 0 To window.glass.Count - 1
            aryXPositions(j) = window.glass.Item(j).StartX
            aryYPositions(j) = window.glass.Item(j).StartY
        Next j

        If window.glass.Count > 1 Then
            Array.Sort(Of Single)(aryXPositions)
            Array.Sort(Of Single)(aryYPositions)
        End If

        Select Case window.ProductType
            ' The lowest StartY becomes Bottom and the highest becomes Top. A single pane has rank
            ' 0 equal to UBound, and the first matching Case wins, so it is Bottom. If two panes
            ' share a StartY, both ranks match and the later rank overwrites the earlier one, so
            ' for two panes the result is Top.
            Case ProductTypes.Picture, ProductTypes.SlidingPicture, ProductTypes.Udt_1029_DoublePicture, ProductTypes.Udt_1678_SlidingPicture
                For j = 0 To UBound(aryYPositions)
                    If (oGlass.StartY = aryYPositions(j)) Then
                        Select Case j
                            Case 0
                                CurrentLocation = SharedLibrary.GlassLocations.Bottom
                            Case UBound(aryYPositions)
                                CurrentLocation = SharedLibrary.GlassLocations.Top
                        End Select
                    End If
                Next
                ' A second pass labels the middle rank Center for exactly three panes, and it also
                ' reassigns the Bottom and Top labels.
                If (window.glass.Count = 3) Then
                    For j = 0 To UBound(aryYPositions)
                        If (oGlass.StartY = aryYPositions(j)) Then
                            Select Case j
                                Case 0
                                    CurrentLocation = SharedLibrary.GlassLocations.Bottom
                                Case 1
                                    CurrentLocation = SharedLibrary.GlassLocations.Center
                                Case 2
                                    CurrentLocation = SharedLibrary.GlassLocations.Top
                            End Select
                        End If
                    Next
                End If
            ' Labels only ranks 0 to 2, so a fourth distinct StartY keeps NotSpecified.
            Case ProductTypes.Triple '( Horiztonal Sliders)
                For j = 0 To UBound(aryYPositions)
                    If (oGlass.StartY = aryYPositions(j)) Then
                        Select Case j
                            Case 0
                                CurrentLocation = SharedLibrary.GlassLocations.Bottom
                            Case 1
                                CurrentLocation = SharedLibrary.GlassLocations.Center
                            Case 2
                                CurrentLocation = SharedLibrary.GlassLocations.Top
                        End Select
                    End If
                Next
            ' The leftmost StartX becomes Left and the rightmost becomes Right. A lone pane is
            ' Left, and inner ranks keep NotSpecified.
            Case ProductTypes.Casement_1p, ProductTypes.CasementLeft_1ps, ProductTypes.CasementRight_1ps,
                 ProductTypes.Awning_1ps, ProductTypes.FixedSash_1ps, ProductTypes.SingleHung_1p, ProductTypes.DoubleHung_1ps,
                 ProductTypes.SingleSlider_1ps, ProductTypes.FixedTransom_1p, ProductTypes.Transom_1ps, ProductTypes.Udt_1031_FullCircle,
                 ProductTypes.Udt_1769_FullOval, ProductTypes.DoubleSlider_1ps, ProductTypes.CroppedCircle,
                 ProductTypes.QuarterCircle, ProductTypes.HalfCircle, ProductTypes.ThreeQuarterCircle, ProductTypes.CroppedOval,
                 ProductTypes.QuarterOval, ProductTypes.HalfOval, ProductTypes.ThreeQuarterOval
                For j = 0 To UBound(aryXPositions)
                    If (oGlass.StartX = aryXPositions(j)) Then
                        Select Case j
                            Case 0
                                CurrentLocation = SharedLibrary.GlassLocations.Left
                            Case UBound(aryXPositions)
                                CurrentLocation = SharedLibrary.GlassLocations.Right
                        End Select
                    End If
                Next
            ' Ranks 0, 1 and 2 by StartX become Left, Center and Right.
            Case ProductTypes.Udt_1028_DoubleFixedSash, ProductTypes.Fin_FixedSash1, ProductTypes.Fin_FixedSash2, ProductTypes.Udt_1675_HalfOval, _
                 ProductTypes.Udt_1676_QuarterOval, ProductTypes.Udt_1677_HopeIsland_SlidingPicture, ProductTypes.Udt_1963_RoundTop, ProductTypes.Udt_1964_ShedShape, _
                 ProductTypes.Udt_1965_TropicalIsland, ProductTypes.Udt_1770_Fin_FixedSash_Right, ProductTypes.Udt_1770_Fin_FixedSash_Left
                For j = 0 To UBound(aryXPositions)
                    If (oGlass.StartX = aryXPositions(j)) Then
                        Select Case j
                            Case 0
                                CurrentLocation = SharedLibrary.GlassLocations.Left
                            Case 1
                                CurrentLocation = SharedLibrary.GlassLocations.Center
                            Case 2
                                CurrentLocation = SharedLibrary.GlassLocations.Right
                        End Select
                    End If
                Next
            ' Ranks 0 to 3 by StartX become Left, LeftCenter, RightCenter and Right.
            Case ProductTypes.FixedTransom_AW_2P, ProductTypes.Udt_1767_Transom_2ps, ProductTypes.DoubleSlider_2p
                For j = 0 To UBound(aryXPositions)
                    If (oGlass.StartX = aryXPositions(j)) Then
                        Select Case j
                            Case 0
                                CurrentLocation = SharedLibrary.GlassLocations.Left
                            Case 1
                                CurrentLocation = SharedLibrary.GlassLocations.LeftCenter
                            Case 2
                                CurrentLocation = SharedLibrary.GlassLocations.RightCenter
                            Case 3
                                CurrentLocation = SharedLibrary.GlassLocations.Right
                        End Select
                    End If
                Next
            Case Else
                CurrentLocation = SharedLibrary.GlassLocations.Unknown
        End Select
        Return CurrentLocation
    End Function
#End Region

End Class
