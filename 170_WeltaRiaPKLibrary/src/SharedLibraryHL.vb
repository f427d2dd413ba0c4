' Shared helper routines on the SharedLibrary partial class for window configuration code: looking
' up questions and attribute values with logged fallbacks, building the DXF folder path, calling
' routines in PK libraries, mapping glass panes to named positions, grouping window shapes, and
' reading and writing per-object property bags. Errors go through GenerateStandardPKError, which
' logs each exception when it is built and hands it back for the caller to throw. The glass
' routines sort the window's panes by start coordinate and use the product type to turn a sorted
' index into a GlassLocations value or back. FindGlassForSubUnit and UpdateSubUnitFromGlass are
' meant to run in that order: first find a window's pane for a glass sub unit, then copy that
' pane's size and position onto the sub unit.
Imports System.Runtime.InteropServices
Imports ZALDETIA.DataLibrary
Imports ZALDETIA.Interface
Imports WeltaRia
Imports WeltaRia.Data

#Region " Enumerations "
#End Region

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region " Constructors "
#End Region

#Region " Enumerations "
#End Region

#Region " Operation / Venting Sub Units "
#End Region

#Region " Help Routines "
#End Region

#Region " Global functions "

    ''' <summary>
    ''' Returns the "Operation / Venting" question from the window's "Unit Type" group, or Nothing
    ''' if either the group or the question is absent; the group is checked before its Questions
    ''' collection is indexed.
    ''' </summary>
    Public Shared Function GetOperationQuestion(ByVal SourceWindow As AWindow) As Question
        If (Not IsNothing(SourceWindow.QuestionGroups("Unit Type"))) AndAlso _
            (Not IsNothing(SourceWindow.QuestionGroups("Unit Type").Questions("Operation / Venting"))) Then
            Return SourceWindow.QuestionGroups("Unit Type").Questions("Operation / Venting")
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the DXF path for the specified opening.
    ''' </summary>
    ''' <returns>String containing DXF path.</returns>
    Public Shared Function GetDXFPath(ByVal SourceDataAccess As Data.IDataAccess) As String
        ' A negative PKVersion together with a PKPath of exactly c:\test, or anything below it,
        ' picks the fixed folder; "c:\testing" fails both tests because StartsWith looks for the
        ' trailing backslash.
        If SourceDataAccess.PKVersion < 0 AndAlso (SourceDataAccess.PKPath.Equals("c:\test", StringComparison.InvariantCultureIgnoreCase) Or _
            SourceDataAccess.PKPath.StartsWith("c:\test\", StringComparison.InvariantCultureIgnoreCase)) Then
            Return "C:\Test\DXFs\"
        End If
        ' The result always ends in a backslash, so callers can append a file name directly; for
        ' example, a ConfiguratorPath of D:\Cfg gives "D:\Cfg\DXFs\".
        Return System.IO.Path.Combine(SourceDataAccess.ConfiguratorPath, "DXFs") & "\"
    End Function

    ''' <summary>
    ''' Run a routine in a custom PK library.
    ''' </summary>
    Public Shared Sub RunPKLibraryRoutine(ByVal SourceLibrary As MIREVELLibrary, _
                                          ByVal PKLibraryID As Integer, _
                                          ByVal ClassName As String, _
                                          ByVal RoutineName As String, _
                                          ByVal ParamArray RoutineParameters As Object())
        ' Identifies the PK library by numeric ID; the overload below does the same by name and
        ' adds the library, class and routine names to the error text.
        If Not IsNothing(SourceLibrary) Then
            Try
                ' Any exception from the call, including a CustomPKException, is wrapped in a new
                ' CustomPKException and logged before it is rethrown, so the original error stays
                ' available as the inner exception.
                SourceLibrary.RunPKLibraryClassFunction(PKLibraryID, ClassName, RoutineName, RoutineParameters)
            Catch ex As Exception
                Throw GenerateStandardPKError("Error during PK library routine call.", ex)
            End Try
        Else
            ' The error is logged inside GenerateStandardPKError before it is thrown.
            Throw GenerateStandardPKError("Library Object does not exists.  This is required to call a PK Library routine.")
        End If
    End Sub

    ''' <summary>
    ''' Run a routine in a custom PK library.
    ''' </summary>
    Public Shared Sub RunPKLibraryRoutine(ByVal SourceLibrary As MIREVELLibrary, _
                                          ByVal PKLibraryName As String, _
                                          ByVal ClassName As String, _
                                          ByVal RoutineName As String, _
                                          ByVal ParamArray RoutineParameters As Object())
        If Not IsNothing(SourceLibrary) Then
            Try
                ' Same as the ID overload, except that the error message names the library, class
                ' and routine, which makes the log entry traceable without the inner exception.
                SourceLibrary.RunPKLibraryClassFunction(PKLibraryName, ClassName, RoutineName, RoutineParameters)
            Catch ex As Exception
                Throw GenerateStandardPKError("Error during PK library routine call." & ControlChars.NewLine & _
                 "PK Library Name: " & PKLibraryName & "; Class Name: " & ClassName & ";  Routine Name: " & RoutineName, ex)
            End Try
        Else
            Throw GenerateStandardPKError("Library Object does not exists.  This is required to call a PK Library routine.")
        End If
    End Sub

    ''' <summary>
    ''' Prefixes every line of SourceText with IndentCount tab characters and rejoins the lines with
    ''' NewLine, with no trailing line break; for example, "a" &amp; NewLine &amp; "b" with a count
    ''' of 2 gives two tabs, "a", NewLine, two tabs, "b".
    ''' </summary>
    Public Shared Function IndentTextBlock(ByVal SourceText As String, ByVal IndentCount As Integer) As String
        Dim intIndent As Integer
        Dim strReturnMessage As String = ""
        Dim intCurrent As Integer = 0

        ' Splits only on the full NewLine sequence, so a bare line feed stays inside a line; an
        ' empty SourceText gives one empty element, and the result is then just the tabs.
        Dim strMessages() As String = Split(SourceText, ControlChars.NewLine)
        Dim strMessage As String
        Dim strCurrentLine As String
        For Each strMessage In strMessages
            intCurrent += 1
            strCurrentLine = ""
            ' A count of zero or less skips this loop, so the lines come back unindented.
            For intIndent = 1 To IndentCount
                strCurrentLine = strCurrentLine & ControlChars.Tab
            Next
            strCurrentLine = strCurrentLine & strMessage
            strReturnMessage = strReturnMessage & strCurrentLine
            ' intCurrent counts the lines already written, which keeps the separator off the last
            ' line.
            If intCurrent <> strMessages.Length Then
                strReturnMessage = strReturnMessage & ControlChars.NewLine
            End If
        Next

        Return strReturnMessage
    End Function

    ''' <summary>
    ''' Each GenerateStandardPKError overload builds a CustomPKException, writes it to the error log
    ''' at once, and returns it instead of throwing, so callers write "Throw
    ''' GenerateStandardPKError(...)" and the log entry exists even if a caller later catches it.
    ''' </summary>
    Public Shared Function GenerateStandardPKError() As CustomPKException
        Dim exError As New CustomPKException()
        WriteSimpleErrorLogMessage(exError)
        Return exError
    End Function
    Public Shared Function GenerateStandardPKError(ByVal SourceMessage As String) As CustomPKException
        Dim exError As New CustomPKException(SourceMessage)
        WriteSimpleErrorLogMessage(exError)
        Return exError
    End Function
    Public Shared Function GenerateStandardPKError(ByVal SourceMessage As String, ByVal SourceInnerException As Exception) As CustomPKException
        Dim exError As New CustomPKException(SourceMessage, SourceInnerException)
        WriteSimpleErrorLogMessage(exError)
        Return exError
    End Function

    ''' <summary>
    ''' Builds the message from the method's name in quotes, typically passed as
    ''' MethodBase.GetCurrentMethod(), then goes through the string overload so the error is still
    ''' logged once.
    ''' </summary>
    Public Shared Function GenerateStandardPKError(ByVal SourceMethod As Reflection.MethodBase) As CustomPKException
        Return GenerateStandardPKError("PK Error Encountered - Error occured in """ & SourceMethod.Name & """")
    End Function
    Public Shared Function GenerateStandardPKError(ByVal SourceMethod As Reflection.MethodBase, ByVal SourceInnerException As Exception) As CustomPKException
        Return GenerateStandardPKError("PK Error Encountered - Error occured in """ & SourceMethod.Name & """", SourceInnerException)
    End Function

    ''' <summary>
    ''' Reads an attribute with a lookup on the window and converts it to Single; an empty or
    ''' Nothing lookup result (Len returns 0 for both) or a non-numeric one logs a warning with the
    ''' lookup keys and returns DefaultValue, which is -1 unless given. IsNumeric and CSng follow
    ''' the current culture's number format, so "12.5" gives 12.5 where a period is the decimal
    ''' separator.
    ''' </summary>
    Public Shared Function GetAttrFloatValue(ByVal window As AWindow, ByVal GroupNo As Integer, ByVal Attr1 As String, ByVal Attr2 As String, ByVal Attr3 As String, Optional ByVal DefaultValue As Single = -1) As Single
        Dim strValue As String
        strValue = window.LookupAttribute(GroupNo, Attr1, Attr2, Attr3)
        If Len(strValue) > 0 Then
            If IsNumeric(strValue) Then
                Return CSng(strValue)
            Else
                WriteSimpleLogMessage("<GetAttrFloatValue>  Value returned from attribute lookup was not a numeric value.  Using default value " & DefaultValue.ToString & ".", StatusReportingHelpers.GenerateAttributeLookupReport(GroupNo, Attr1, Attr2, Attr3), StatusErrorLevels.Warning)
            End If
        Else
            WriteSimpleLogMessage("<GetAttrFloatValue>  Could not get value from attribute lookup.  Using default value of " & DefaultValue.ToString & ".", StatusReportingHelpers.GenerateAttributeLookupReport(GroupNo, Attr1, Attr2, Attr3), StatusErrorLevels.Warning)
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Like GetAttrFloatValue but with no numeric check: any non-empty lookup result is returned as
    ''' is, and an empty or Nothing result logs a warning and returns DefaultValue.
    ''' </summary>
    Public Shared Function GetAttrStringValue(ByVal window As AWindow, ByVal GroupNo As Integer, ByVal Attr1 As String, ByVal Attr2 As String, ByVal Attr3 As String, Optional ByVal DefaultValue As String = "") As String
        Dim strValue As String
        strValue = window.LookupAttribute(GroupNo, Attr1, Attr2, Attr3)
        If Len(strValue) > 0 Then
            Return strValue
        Else
            WriteSimpleLogMessage("<GetAttrStringValue>  Could not get value from attribute lookup.  Using default value of " & DefaultValue.ToString & ".", StatusReportingHelpers.GenerateAttributeLookupReport(GroupNo, Attr1, Attr2, Attr3), StatusErrorLevels.Warning)
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Finds the pane by reference identity, not by value; if it is not in the window's glass
    ''' collection, the loop runs to the end and the result equals glass.Count, one past the last
    ''' valid index, so callers must compare against Count.
    ''' </summary>
    Public Shared Function GetGlassIndex(ByVal window As AWindow, ByVal SourceGlass As Glass) As Integer
        Dim intCtr As Integer
        For intCtr = 0 To window.glass.Count - 1
            If SourceGlass Is window.glass(intCtr) Then
                Exit For
            End If
        Next
        Return intCtr
    End Function

    ''' <summary>
    ''' Positions are relative to the other panes of the same window; NotSpecified is what a pane
    ''' gets when its product type is handled but its sorted index has no name, and Unknown is used
    ''' for product types not handled at all.
    ''' </summary>
    Public Enum GlassLocations
        NotSpecified
        Left
        LeftCenter
        RightCenter
        Right
        Top
        Center
        Bottom
        Unknown
    End Enum

    ''' <summary>
    ''' Names a pane's position by ranking its start coordinate among all panes of the window:
    ''' StartY is used for the stacked product types 9, 11 and 13, and StartX for the side-by-side
    ''' ones.
    ''' </summary>
    Public Shared Function GetStandardGlassLocation(ByVal window As AWindow, ByVal oGlass As Glass) As GlassLocations
        Dim retval As GlassLocations = GlassLocations.NotSpecified
        Dim intCtr As Integer
        ' X and Y values are copied into separate arrays and sorted on their own, so the rank of a
        ' pane's X does not depend on its Y.
        Dim fltAllX(window.glass.Count - 1) As Single
        Dim fltAllY(window.glass.Count - 1) As Single

        'put glass x and y in an array
        For intCtr = 0 To window.glass.Count - 1
            fltAllX(intCtr) = window.glass(intCtr).StartX
            fltAllY(intCtr) = window.glass(intCtr).StartY
        Next

        'don't have to sort glass if only one
        If window.glass.Count > 1 Then
            'sort smallest to largest
            Array.Sort(fltAllX)
            ' Matching below compares exact Single values from the same source, so no tolerance is
            ' needed; if two panes share a coordinate, the loop keeps going and the last equal
            ' index decides the result.
            Array.Sort(fltAllY)
        End If

        ' Only panes whose rank matches one of the listed indices get a position; any other rank,
        ' such as a middle pane in a two-position type, stays NotSpecified.
        Select Case window.ProductType
            Case 9, 11  '1x2h, 1x3h
                For intCtr = 0 To UBound(fltAllY)
                    If oGlass.StartY = fltAllY(intCtr) Then
                        Select Case intCtr
                            Case 0  'lower
                                retval = GlassLocations.Bottom
                            ' Select Case takes the first matching Case, so with a single pane
                            ' UBound is 0 and that pane is reported as Bottom, not Top.
                            Case UBound(fltAllY)  'upper
                                retval = GlassLocations.Top
                        End Select
                    End If
                Next
            Case 13 '1x4
                ' Uses fixed indices 0 to 2, so this type is expected to have three panes stacked
                ' vertically.
                For intCtr = 0 To UBound(fltAllY)
                    If oGlass.StartY = fltAllY(intCtr) Then
                        Select Case intCtr
                            Case 0  'lower
                                retval = GlassLocations.Bottom
                            Case 1  'middle
                                retval = GlassLocations.Center
                            Case 2  'upper
                                retval = GlassLocations.Top
                        End Select
                    End If
                Next
            Case 15, 17, 23, 24, 31, 36, 41, 64 '2x1, 2x5mull, 2x5stack, 2x6h, 2x12hmull, 2x12hstack, 3x5mull, 3X5Stack
                ' With two panes at StartX 10 and 40, the sorted array is {10, 40}, so the pane at
                ' 10 is Left (index 0) and the pane at 40 is Right (index UBound = 1).
                For intCtr = 0 To UBound(fltAllX)
                    If oGlass.StartX = fltAllX(intCtr) Then
                        Select Case intCtr
                            Case 0  'left
                                retval = GlassLocations.Left
                            Case UBound(fltAllX)  'right
                                retval = GlassLocations.Right
                        End Select
                    End If
                Next
            Case 19, 25, 32, 37, 42 '3x1, 3x5mull, 3x5stack, 3x12Hmull, 3x12Hstack
                ' Fixed indices give three positions from left to right; a fourth pane at index 3
                ' would stay NotSpecified.
                For intCtr = 0 To UBound(fltAllX)
                    If oGlass.StartX = fltAllX(intCtr) Then
                        Select Case intCtr
                            Case 0  'left
                                retval = GlassLocations.Left
                            Case 1  'middle
                                retval = GlassLocations.Center
                            Case 2  'right
                                retval = GlassLocations.Right
                        End Select
                    End If
                Next
            Case 21, 26, 33, 38, 43 '4x3h,6OX24M4O8,6OX24M4O12,6OX36M4O12,6OX36M4O8
                ' Four panes from left to right: 0 Left, 1 LeftCenter, 2 RightCenter, 3 Right.
                For intCtr = 0 To UBound(fltAllX)
                    If oGlass.StartX = fltAllX(intCtr) Then
                        Select Case intCtr
                            Case 0  'left
                                retval = GlassLocations.Left
                            Case 1  'left center
                                retval = GlassLocations.LeftCenter
                            Case 2  'right center
                                retval = GlassLocations.RightCenter
                            Case 3  'right
                                retval = GlassLocations.Right
                        End Select
                    End If
                Next
            Case Else
                retval = GlassLocations.Unknown
        End Select

        Return retval
    End Function

    ''' <summary>
    ''' The reverse of GetStandardGlassLocation: sorts the panes by position and returns the one at
    ''' the index that matches TargetLocation for the window's product type. Nothing is returned,
    ''' with a logged warning, when the pane count does not fit the type, the type is not listed, or
    ''' the location does not apply to it.
    ''' </summary>
    Public Shared Function GetGlassFromLocation(ByVal window As AWindow, ByVal TargetLocation As GlassLocations) As Glass
        If window.glass.Count = 0 Then Return Nothing

        Dim fltAllX(window.glass.Count - 1) As Single
        Dim oAllGlass(window.glass.Count - 1) As Glass

        ' For the stacked types 9, 11 and 13, the keys array is filled with StartY even though it
        ' is named for X; all other types use StartX.
        Select Case window.ProductType
            Case 9, 11, 13   '1x2h, 1x3h, 1x4
                For intGlassCtr As Integer = 0 To window.glass.Count - 1
                    oAllGlass(intGlassCtr) = window.glass(intGlassCtr)
                    fltAllX(intGlassCtr) = oAllGlass(intGlassCtr).StartY
                Next
            Case Else
                For intGlassCtr As Integer = 0 To window.glass.Count - 1
                    oAllGlass(intGlassCtr) = window.glass(intGlassCtr)
                    fltAllX(intGlassCtr) = oAllGlass(intGlassCtr).StartX
                Next
        End Select

        ' Sorts the keys and reorders the panes in step with them, so oAllGlass(0) is the lowest
        ' or leftmost pane.
        Array.Sort(Of Single, Glass)(fltAllX, oAllGlass)

        Dim retval As Glass = Nothing
        ' This list includes product types (60, 61, 62, 65, 71, 72, 73) that
        ' GetStandardGlassLocation does not handle, so for those types a location maps to a pane
        ' here while the reverse lookup returns Unknown.
        Select Case window.ProductType
            Case 9, 11  '1x2h, 1x3h
                ' Each branch requires the exact pane count for the type; for example, a
                ' three-pane window of type 9 returns Nothing for any location.
                If oAllGlass.Length = 2 Then
                    Select Case TargetLocation
                        Case GlassLocations.Bottom
                            retval = oAllGlass(0)
                        Case GlassLocations.Top
                            retval = oAllGlass(1)
                    End Select
                End If
            Case 13 '1x4
                If oAllGlass.Length = 3 Then
                    Select Case TargetLocation
                        Case GlassLocations.Bottom
                            retval = oAllGlass(0)
                        Case GlassLocations.Center
                            retval = oAllGlass(1)
                        Case GlassLocations.Top
                            retval = oAllGlass(2)
                    End Select
                End If
            Case 15, 17, 23, 24, 31, 36, 41, 60, 64, 65, 71 '2x1, 2x5mull, 2x5stack, 2x6h, 2x12hmull, 2x12hstack, 3x5mull, 3x5stack
                If oAllGlass.Length = 2 Then
                    Select Case TargetLocation
                        Case GlassLocations.Left
                            retval = oAllGlass(0)
                        Case GlassLocations.Right
                            retval = oAllGlass(1)
                    End Select
                End If
            Case 19, 25, 32, 37, 42, 61, 72 '3x1, 3x5mull, 3x5stack, 3x12Hmull, 3x12Hstack, 3x6Hmull, 3x6Hstack
                If oAllGlass.Length = 3 Then
                    Select Case TargetLocation
                        Case GlassLocations.Left
                            retval = oAllGlass(0)
                        Case GlassLocations.Center
                            retval = oAllGlass(1)
                        Case GlassLocations.Right
                            retval = oAllGlass(2)
                    End Select
                End If
            Case 21, 26, 33, 38, 43, 62, 73 '4x3h,6OX24M4O8,6OX24M4O12,6OX36M4O12,6OX36M4O8,3x8Hmull,3x8Hstack
                If oAllGlass.Length = 4 Then
                    Select Case TargetLocation
                        Case GlassLocations.Left
                            retval = oAllGlass(0)
                        Case GlassLocations.LeftCenter
                            retval = oAllGlass(1)
                        Case GlassLocations.RightCenter
                            retval = oAllGlass(2)
                        Case GlassLocations.Right
                            retval = oAllGlass(3)
                    End Select
                End If
        End Select

        ' The warning names the window and the requested location so the failed lookup can be
        ' traced from the log.
        If IsNothing(retval) Then
            WriteSimpleLogMessage("Could not find glass object at specified location for specified window.", _
                                   StatusReportingHelpers.GenerateTextBlockFromStandardAttributes(New StatusReportingHelpers.StandardTextAttribute() { _
                                       New StatusReportingHelpers.StandardTextAttribute("Window", window.ShortDescription), _
                                       New StatusReportingHelpers.StandardTextAttribute("Location", TargetLocation.ToString)}), _
                                   StatusErrorLevels.Warning)
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Maps a glass sub unit's name to a position and gets the matching pane of SourceWindow
    ''' through GetGlassFromLocation; a name not listed falls back to the first pane, if there is
    ''' one. Returns Nothing for a Nothing argument or a sub unit whose type is not Glass.
    ''' </summary>
    Public Shared Function FindGlassForSubUnit(ByVal SourceSubUnit As AWindow, ByVal SourceWindow As AWindow) As Glass
        Dim glsPrimary As Glass = Nothing
        If Not IsNothing(SourceSubUnit) AndAlso Not IsNothing(SourceWindow) Then
            If SourceSubUnit.SubUnitType = SubUnitTypes.Glass Then
                Select Case SourceSubUnit.SubUnitName
                    Case "Left Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.Left)
                    Case "Right Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.Right)
                    Case "Left Center Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.LeftCenter)
                    Case "Right Center Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.RightCenter)
                    Case "Center Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.Center)
                    Case "Upper Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.Top)
                    Case "Lower Glass"
                        glsPrimary = GetGlassFromLocation(SourceWindow, GlassLocations.Bottom)
                    Case Else
                        If SourceWindow.glass.Count > 0 Then
                            glsPrimary = SourceWindow.glass(0)
                        End If
                End Select
            End If
        End If
        Return glsPrimary
    End Function

    ''' <summary>
    ''' Makes SourceGlass the only pane of the sub unit and copies its width and height into the
    ''' "Glass Width" and "Glass Height" dimensions, skipping any dimension the sub unit lacks, and
    ''' its start point onto the sub unit. Does nothing unless both arguments are set and the sub
    ''' unit is of Glass type.
    ''' </summary>
    Public Shared Sub UpdateSubUnitFromGlass(ByVal SourceSubUnit As AWindow, ByVal SourceGlass As Glass)
        Dim dimPrimaryW As Dimension, dimPrimaryH As Dimension
        If Not IsNothing(SourceSubUnit) AndAlso Not IsNothing(SourceGlass) Then
            If SourceSubUnit.SubUnitType = SubUnitTypes.Glass Then
                ' Clearing first ensures that repeated calls leave exactly one pane rather than
                ' adding more.
                SourceSubUnit.glass.Clear()
                SourceSubUnit.glass.Add(SourceGlass)
                'set sub dimensions
                dimPrimaryW = SourceSubUnit.Dimensions("Glass Width")
                dimPrimaryH = SourceSubUnit.Dimensions("Glass Height")
                If Not IsNothing(dimPrimaryW) Then
                    dimPrimaryW.Value = SourceGlass.Width
                End If
                If Not IsNothing(dimPrimaryH) Then
                    dimPrimaryH.Value = SourceGlass.Height
                End If
                SourceSubUnit.StartX = SourceGlass.StartX
                SourceSubUnit.StartY = SourceGlass.StartY
            End If
        End If
    End Sub

    ''' <summary>
    ''' Groups a specific window shape into a general shape class; the named Semi cases are tested
    ''' before the numeric range, so a named shape whose value falls in 12 to 27 still returns Semi.
    ''' </summary>
    Public Shared Function GetGeneralShape(ByVal SourceShape As WindowTypes) As GeneralShapeTypes
        Select Case SourceShape
            Case WindowTypes.QuarterCircle
                Return GeneralShapeTypes.Radial
            Case WindowTypes.Circle, WindowTypes.HalfCircle, WindowTypes.OctagonHC, WindowTypes.OctagonVC, WindowTypes.PentagonHC, _
                WindowTypes.PentagonVC, WindowTypes.SemiHexagon, WindowTypes.SemiOctagonHC, WindowTypes.SemiOctagonVC, WindowTypes.SemiEllipseVC, _
                WindowTypes.SegmentedHalfCircle
                Return GeneralShapeTypes.Semi
            ' Matches WindowTypes by their numeric values: 12 through 27 inclusive, plus 42.
            Case 12 To 27, 42
                Return GeneralShapeTypes.SemiArch
            Case Else
                Return GeneralShapeTypes.Unknown
        End Select
    End Function

    Public Shared Function GetGeneralShape(ByVal SourceWindow As AWindow) As GeneralShapeTypes
        ' Uses the window's own WindowType; the windowset overload below uses the windowset's
        ' Shape.
        Return GetGeneralShape(SourceWindow.WindowType)
    End Function
    Public Shared Function GetGeneralShape(ByVal SourceWindowset As AWindowset) As GeneralShapeTypes
        Return GetGeneralShape(SourceWindowset.Shape)
    End Function

#End Region

#Region " Generalized Property Bag "

    ''' <summary>
    ''' Inserts the key or overwrites its value if present, so setting the same key twice keeps only
    ''' the latest value; a Nothing key makes the Hashtable throw.
    ''' </summary>
    Public Shared Sub SetPropertyBagItem(ByVal SourcePropertyBag As Hashtable, _
                                      ByVal ItemKey As Object, _
                                      ByVal ItemValue As Object)
        SourcePropertyBag.ContainsKey(ItemKey)
        If SourcePropertyBag.ContainsKey(ItemKey) Then
            SourcePropertyBag(ItemKey) = ItemValue
        Else
            SourcePropertyBag.Add(ItemKey, ItemValue)
        End If
    End Sub
    ''' <summary>
    ''' The window, windowset and window group overloads do nothing when the object has no property
    ''' bag, so the value is silently discarded instead of a bag being created.
    ''' </summary>
    Public Shared Sub SetPropertyBagItem(ByVal SourceWindow As AWindow,
                                         ByVal ItemKey As Object,
                                         ByVal ItemValue As Object)
        If Not IsNothing(SourceWindow.PropertyBag) Then
            SetPropertyBagItem(SourceWindow.PropertyBag, ItemKey, ItemValue)
        End If
    End Sub
    Public Shared Sub SetPropertyBagItem(ByVal SourceWindowset As AWindowset, _
                                           ByVal ItemKey As Object, _
                                           ByVal ItemValue As Object)
        If Not IsNothing(SourceWindowset.PropertyBag) Then
            SetPropertyBagItem(SourceWindowset.PropertyBag, ItemKey, ItemValue)
        End If
    End Sub
    Public Shared Sub SetPropertyBagItem(ByVal SourceWindowGroup As AWindowGroup, _
                                           ByVal ItemKey As Object, _
                                           ByVal ItemValue As Object)
        If Not IsNothing(SourceWindowGroup.PropertyBag) Then
            SetPropertyBagItem(SourceWindowGroup.PropertyBag, ItemKey, ItemValue)
        End If
    End Sub

    Public Shared Function GetPropertyBagItem(ByVal SourcePropertyBag As Hashtable, _
                                              ByVal ItemKey As Object) As Object
        Dim objReturnValue As Object
        ' Hashtable's indexer returns Nothing for a missing key, so a missing key and a key stored
        ' with a Nothing value look the same to callers.
        objReturnValue = SourcePropertyBag(ItemKey)
        If Not IsNothing(objReturnValue) Then
            Return objReturnValue
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetPropertyBagItem(ByVal SourceWindow As AWindow, _
                                              ByVal ItemKey As Object) As Object
        ' A missing property bag is treated like a missing key and gives Nothing.
        If Not IsNothing(SourceWindow.PropertyBag) Then
            Return GetPropertyBagItem(SourceWindow.PropertyBag, ItemKey)
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetPropertyBagItem(ByVal SourceWindowset As AWindowset, _
                                              ByVal ItemKey As Object) As Object
        If Not IsNothing(SourceWindowset.PropertyBag) Then
            Return GetPropertyBagItem(SourceWindowset.PropertyBag, ItemKey)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' True only when the stored value is a Boolean equal to True; the string "True", the integer
    ''' 1, a missing key, or a missing bag all give False.
    ''' </summary>
    Public Shared Function GetPropertyBagFlag(ByVal SourcePropertyBag As Hashtable, _
                                              ByVal ItemKey As Object) As Boolean
        Dim objReturnValue As Object
        objReturnValue = GetPropertyBagItem(SourcePropertyBag, ItemKey)
        'See if value when casted is true....
        If Not IsNothing(objReturnValue) AndAlso _
           objReturnValue.GetType Is GetType(Boolean) AndAlso _
           CType(objReturnValue, Boolean) = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns False when the window has no property bag, the same as a missing key.
    ''' </summary>
    Public Shared Function GetPropertyBagFlag(ByVal SourceWindow As AWindow, _
                                      ByVal ItemKey As Object) As Boolean
        If Not IsNothing(SourceWindow.PropertyBag) Then
            Return GetPropertyBagFlag(SourceWindow.PropertyBag, ItemKey)
        Else
            Return False
        End If
    End Function
    Public Shared Function GetPropertyBagFlag(ByVal SourceWindowset As AWindowset, _
                                      ByVal ItemKey As Object) As Boolean
        ' Same rule for a windowset: no property bag means False.
        If Not IsNothing(SourceWindowset.PropertyBag) Then
            Return GetPropertyBagFlag(SourceWindowset.PropertyBag, ItemKey)
        Else
            Return False
        End If
    End Function

#End Region

#Region " Button Routine Library "
#End Region

End Class

#Region " Script based library reference wrappers "
#End Region
