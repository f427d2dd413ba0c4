' Shared helpers read window, glass, windowset and mull answers by fixed question and dimension
' names, and turn them into counts, angles, visibility flags and name lists. Lite counts come from
' per-glass questions, and the per-unit overloads sum the per-glass results; the spoke count
' returns zero whenever the same glass has spider lites. Corner handling runs in order:
' InitializeCornerUnitMulls picks an Angled or Non-Angled answer for a mull from the corner
' locations of its first left and right windows and records it through a windowset. It then calls
' FilterCornerUnitMull, which shows or hides the corner width questions based on the mull's
' current answer. The remaining members hand frame group generation to another library class by
' name, gather and cast objects, build file paths and dimension-name lists, and carry limitation
' settings in a structure and a property-bag class.
Imports WeltaRia.Data.PK1
Imports WeltaRia.InterfaceLibrary
Imports DorroTo.RenderControl.Primes
Imports System.IO
Imports WeltaRia
Imports System.Drawing

Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary
#Region " Window Specific Shared Functions "
    ''' <summary>
    ''' This function returns the number of spoke lites for a radial glass (i.e. circle or arc shaped).
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <param name="glass"></param>
    ''' <returns>Float - Number of Lites Spoke </returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesSpoke(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim SpokeQuestion As Question
        Dim Spokecount As Single = 0

        ' Every gate below must pass for a non-zero result: a positive Number of Radius Lites, no
        ' positive Number of Radius Bars, a Hub Type that is absent or not Solid Hub, and no
        ' positive spider count on the same glass. Example: 6 radius lites, 0 bars, no hub
        ' question and 0 spider lites give 6; the same glass with 4 spider lites gives 0.
        SpokeQuestion = glass.Questions("Number of Radius Lites")
        If Not SpokeQuestion Is Nothing Then
            If SpokeQuestion.CurrentFloatValue > 0 Then
                Dim radiusBarQuestion = glass.Questions("Number of Radius Bars")

                ' A missing bars question counts as zero bars; OrElse short-circuits so
                ' CurrentFloatValue is never read from Nothing.
                If radiusBarQuestion Is Nothing OrElse radiusBarQuestion.CurrentFloatValue <= 0 Then

                    'ASISP1-1531 - Make sure the hub type is not solid hub
                    Dim hubTypeQuestion = glass.Questions("Hub Type")
                    ' Compares the backend name, not the display text, and a missing hub question
                    ' lets the count through.
                    If hubTypeQuestion Is Nothing OrElse hubTypeQuestion.CurrentAnswerBackendName <> "Solid Hub" Then

                        ' Uses the single-glass spider overload, so only this glass's spider lites
                        ' matter, not those of the unit's other glass.
                        If GetNumberOfLitesSpider(unit, glass) <= 0 Then
                            Spokecount = SpokeQuestion.CurrentFloatValue
                        End If
                    End If
                End If

            End If
        End If
        ' Stays 0 when any gate fails, including when the radius lites question is missing or not
        ' positive.
        Return Spokecount

    End Function

    'Overload function - without glass
    ''' <summary>
    ''' This function returns the number of spider lites.
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <returns>Float - Number of Lites Spider </returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesSpider(ByVal unit As AWindow) As Single
        Dim SpiderCount As Single = 0
        ' Sums the single-glass overload over every glass in the unit, so a unit with no glass
        ' yields 0.
        For Each glass As Glass In unit.glass
            SpiderCount += GetNumberOfLitesSpider(unit, glass)
        Next

        Return SpiderCount
    End Function

    ''' <summary>
    ''' This function returns the number of spider lites.
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <returns>Float - Number of Lites Spider </returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesSpider(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim SpiderQuestion As Question
        Dim SpiderCount As Single = 0
        ' A missing question and a value of zero or below both give 0, so a negative answer never
        ' lowers the sum in the unit overload.
        SpiderQuestion = glass.Questions("Number of Spider Lites")

        If Not SpiderQuestion Is Nothing Then
            If SpiderQuestion.CurrentFloatValue > 0 Then
                SpiderCount = SpiderQuestion.CurrentFloatValue

            End If
        End If

        Return SpiderCount
    End Function

    ''' <summary>
    ''' This function returns the number of gothic lites is the total number of lites in all glass.
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <returns>Float - Number of Lites Gothic </returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesGothic(ByVal unit As AWindow) As Single
        Dim GothicCount As Single = 0
        ' Same summing pattern as the spider overload; for example, two glasses with 2 and 3
        ' gothic lites give 5.
        For Each glass As Glass In unit.glass
            GothicCount += GetNumberOfLitesGothic(unit, glass)
        Next

        Return GothicCount
    End Function

    ''' <summary>
    ''' This function returns the number of gothic lites for the given glass.
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <returns>Float - Number of Lites Gothic </returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesGothic(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim GothicQuestion As Question
        Dim GothicCount As Single = 0

        ' Mirrors the spider lookup: only a positive Number of Gothic Lites answer is returned,
        ' and anything else gives 0.
        GothicQuestion = glass.Questions("Number of Gothic Lites")
        If Not GothicQuestion Is Nothing Then
            If GothicQuestion.CurrentFloatValue > 0 Then
                GothicCount = GothicQuestion.CurrentFloatValue

            End If
        End If

        Return GothicCount
    End Function

#Region "Corner Angle Functions"
    ''' <summary>
    ''' Returns the Corner Angle if it is a corner window or zero 
    ''' </summary>
    ''' <param name="windowset"></param>
    ''' <param name="ConvertToRadian"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCornerAngle(ByVal windowset As AWindowset, ByVal ConvertToRadian As Boolean) As Single
        ' Left at 0 unless a dimension supplies a value; the Exit Function paths below return 0
        ' because no return value has been assigned.
        Dim CornerAngle As Single
        Dim AngleInDegree As Single
        Dim CornerAngleDimension As Dimension

        If Not IsNothing(windowset) Then
            CornerAngleDimension = windowset.Dimensions("Corner Angle")
            If Not IsNothing(CornerAngleDimension) Then
                ' Dropdown dimensions keep the angle on the chosen answer's FloatValue, and float
                ' text entries keep it in Value; any other question type returns 0.
                Select Case CornerAngleDimension.QuestionType
                    Case QuestionTypes.Dropdown
                        If CornerAngleDimension.CurrentAnswer Is Nothing Then
                            Exit Function
                        End If
                        CornerAngle = CornerAngleDimension.CurrentAnswer.FloatValue
                    Case QuestionTypes.TextEntryFloat
                        CornerAngle = CornerAngleDimension.Value
                    Case Else
                        Exit Function
                End Select
            End If
        End If

        'Added for ASISP1-771
        If CornerAngle < 0 Then
            ' A negative angle from the main dimension switches to the Custom Corner Angle
            ' dimension. windowset cannot be Nothing here, because CornerAngle only goes negative
            ' after the first block has read it.
            CornerAngleDimension = windowset.Dimensions("Custom Corner Angle")
            If Not IsNothing(CornerAngleDimension) Then CornerAngle = CornerAngleDimension.Value
        End If

        ' Zero and negative results both return 0. Example: 90 with ConvertToRadian gives 90 * pi
        ' / 180, about 1.5708; without conversion, 90 is returned unchanged.
        If CornerAngle > 0 Then
            AngleInDegree = CornerAngle

            If ConvertToRadian Then
                AngleInDegree = CSng(CornerAngle * (Math.PI / 180))
            End If
            Return AngleInDegree
        Else
            Return 0
        End If
    End Function

    Public Shared Sub InitializeCornerUnitMulls(SourceMull As WeltaRia.Mull, SourceWindowGroup As WeltaRia.AWindowGroup, SourceWindowSet As WeltaRia.AWindowset)
        ''---------------------------------------------------------------------------------------------------------------
        'When Corner Window is placed in Corner Mull the default for the Mull Question should be set to Angled Mull
        ''---------------------------------------------------------------------------------------------------------------
        Dim msqMullAngleType As ExtensibleMullQuestion
        Dim answMullAngleType As Answer
        Dim eanMullAngleType As ExtensibleMullAnswer
        ' When the mull has no Mull Angle Type question, nothing is answered, but the filter call
        ' at the end still runs and returns early on the same missing question.
        msqMullAngleType = SourceMull.Questions("Mull Angle Type")
        If Not msqMullAngleType Is Nothing Then
            If SourceMull.LeftWindows.Count > 0 AndAlso SourceMull.RightWindows.Count > 0 AndAlso SourceMull.LeftWindows.Count > 0 AndAlso SourceMull.RightWindows.Count > 0 Then

                'Working with two side of mull windows.
                Dim LeftSideWindow As WeltaRia.AWindow = CType(SourceMull.LeftWindows(0), WeltaRia.AWindow)
                ' Only the first window on each side decides the answer.
                Dim RightSideWindow As WeltaRia.AWindow = CType(SourceMull.RightWindows(0), WeltaRia.AWindow)
                If Not LeftSideWindow Is Nothing AndAlso Not RightSideWindow Is Nothing Then
                    'Get Corner window Location
                    Dim dimCornerLoc1 As Dimension = LeftSideWindow.Dimensions("Corner Unit Location")
                    Dim dimCornerLoc2 As Dimension = RightSideWindow.Dimensions("Corner Unit Location")
                    ' Despite its name, answMullAngleType holds the left window's Corner Unit
                    ' Location answer here; a missing dimension yields Nothing rather than an
                    ' exception.
                    answMullAngleType = If(dimCornerLoc1 Is Nothing, Nothing, dimCornerLoc1.CurrentAnswer)
                    Dim answCornerLoc2 As Answer = If(dimCornerLoc2 Is Nothing, Nothing, dimCornerLoc2.CurrentAnswer)

                    ''check if both side of the windows are for corner.....
                    If Not answMullAngleType Is Nothing AndAlso Not answCornerLoc2 Is Nothing Then
                        ''set new set answer for mull
                        If answMullAngleType.FloatValue = 1 AndAlso answCornerLoc2.FloatValue = 2 Then
                            ' Angled only when the left window is at location 1 and the right at
                            ' location 2; any other pair, including 2 and 1, picks Non-Angled.
                            eanMullAngleType = msqMullAngleType.Answers("Angled Mull")
                        Else
                            eanMullAngleType = msqMullAngleType.Answers("Non-Angled Mull")
                        End If

                        ' If the question does not offer the chosen answer, no change is recorded.
                        If Not eanMullAngleType Is Nothing Then
                            Dim UnitWindowset As AWindowset = LeftSideWindow.ParentWindowset
                            If Not SourceWindowSet Is Nothing Then
                                ' The caller's windowset records the change, tagged as answered by
                                ' code, when one is given; otherwise the left window's parent
                                ' windowset records it.
                                SourceWindowSet.TrackMullQuestionChange(msqMullAngleType, eanMullAngleType, SourceMull, AnsweredBy.Code)
                            Else
                                UnitWindowset.TrackMullQuestionChange(msqMullAngleType, eanMullAngleType, SourceMull, AnsweredBy.Code)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Runs whether or not an answer was recorded, so visibility follows the mull's current
        ' answer.
        FilterCornerUnitMull(SourceWindowGroup, SourceWindowSet, SourceMull)
    End Sub

    Public Shared Sub FilterCornerUnitMull(ByVal SourceWindowGroup As WeltaRia.AWindowGroup, ByVal SourceWindowset As AWindowset, ByVal SourceMull As Mull)
        ' Guards a null mull and a mull without the angle question, leaving all visibility
        ' untouched in both cases.
        If SourceMull Is Nothing Then
            Return
        End If

        Dim QuestionMullAngleType As ExtensibleMullQuestion
        QuestionMullAngleType = SourceMull.Questions("Mull Angle Type")

        If QuestionMullAngleType Is Nothing Then
            Return
        End If

        Dim CornerMullWidthVisibility As Boolean = False

        '-----------------------------------------------------------------------------------------------------
        'when Angled mull selected show both the corner mull widths
        '-----------------------------------------------------------------------------------------------------
        If Not QuestionMullAngleType.CurrentAnswer Is Nothing AndAlso QuestionMullAngleType.CurrentAnswer.BackendName = "Angled Mull" Then
            ' Only an Angled Mull backend answer shows the widths; no answer or Non-Angled Mull
            ' leaves the flag False.
            CornerMullWidthVisibility = True
        End If

        Dim extSide1CornerMullWidthQuestion As ExtensibleMullQuestion = CType(SourceMull.Questions("Side 1 Corner Mull Width"), ExtensibleMullQuestion)
        If Not extSide1CornerMullWidthQuestion Is Nothing Then extSide1CornerMullWidthQuestion.Visible = CornerMullWidthVisibility

        Dim extSide2CornerMullWidthQuestion As ExtensibleMullQuestion = CType(SourceMull.Questions("Side 2 Corner Mull Width"), ExtensibleMullQuestion)
        If Not extSide2CornerMullWidthQuestion Is Nothing Then extSide2CornerMullWidthQuestion.Visible = CornerMullWidthVisibility

        ' The angle type question uses the same flag, so it is hidden whenever its current answer
        ' is not Angled Mull.
        QuestionMullAngleType.Visible = CornerMullWidthVisibility
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' This function will create the FrameGroups that are needed to render the window graphically
    ''' </summary>
    ''' <param name="GenerateFrameGroupParams"></param>
    ''' <returns>FrameGroupCollection</returns>
    ''' <remarks></remarks>
    Public Shared Function GenerateFrameGroups(ByRef GenerateFrameGroupParams As GenerateFrameGroupsParam) As FrameGroupCollection
        ' Hands the work to the window group's library object by class and function name. The
        ' parameters travel as the only element of an object array, and CType converts the
        ' returned object to FrameGroupCollection.
        Return CType(GenerateFrameGroupParams.SourceWindowGroup.LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "GenerateFrameGroups", New Object() {GenerateFrameGroupParams}), FrameGroupCollection)
    End Function

    Public Shared Function GetAllWindowsInMull(ByRef SourceMull As Mull) As WindowList
        ' Collects windows in left, right, top, bottom order and skips any side whose list is
        ' Nothing; the result is an empty list when all four are Nothing.
        Dim allWindows As WindowList = New WindowList
        If Not SourceMull.LeftWindows Is Nothing Then
            allWindows.AddRange(SourceMull.LeftWindows)
        End If
        If Not SourceMull.RightWindows Is Nothing Then
            allWindows.AddRange(SourceMull.RightWindows)
        End If
        If Not SourceMull.TopWindows Is Nothing Then
            allWindows.AddRange(SourceMull.TopWindows)
        End If
        If Not SourceMull.BottomWindows Is Nothing Then
            allWindows.AddRange(SourceMull.BottomWindows)
        End If
        Return allWindows
    End Function

    ''' <summary>
    ''' Get the MIREVEL specific Window Advanced Drawing Parametric object
    ''' </summary>
    ''' <param name="w">the window</param>
    ''' <returns>Return the Advanced Drawing Parametric object</returns>
    ''' <remarks></remarks>
    Public Shared Function GetADP(w As AWindow) As AAdvacnedDrawingParametric
        ' Returns Nothing when the window is Nothing, has no ADP, or has an ADP that is not an
        ' AAdvacnedDrawingParametric, because TryCast gives Nothing instead of throwing.
        Dim adp As AAdvacnedDrawingParametric = Nothing
        If Not w Is Nothing AndAlso Not w.ADP Is Nothing Then
            adp = TryCast(w.ADP, AAdvacnedDrawingParametric)
        End If
        Return adp
    End Function

    ''' <summary>
    ''' Get the MIREVEL specific Windowset Advanced Drawing Parametric object
    ''' </summary>
    ''' <param name="ws">the windowset</param>
    ''' <returns>Return the Advanced Drawing Parametric object</returns>
    ''' <remarks></remarks>
    Public Shared Function GetADP(ws As AWindowset) As AAdvacnedDrawingParametric
        ' Same null and type checks as the window overload, applied to the windowset's ADP.
        Dim adp As AAdvacnedDrawingParametric = Nothing
        If Not ws Is Nothing AndAlso Not ws.ADP Is Nothing Then
            adp = TryCast(ws.ADP, AAdvacnedDrawingParametric)
        End If
        Return adp
    End Function


    Public Shared Function GetColor(ByVal color As String) As System.Drawing.Color
        ' Parsing rules, including those for unrecognised strings, are whatever
        ' ConvertStringToColor applies.
        Return DorroTo.RenderControl.Primes.MyUtility.ConvertStringToColor(color)
    End Function

    Public Shared Function FormatImageFileString(ByVal fileName As String, ByVal relativePath As String) As String
        ' Blank or whitespace input on either side returns fileName unchanged. Example with a
        ' backslash separator: images and door.png give images\door.png, and images and \door.png
        ' also give images\door.png, because a leading separator is not doubled.
        If Not String.IsNullOrWhiteSpace(fileName) AndAlso Not String.IsNullOrWhiteSpace(relativePath) Then
            If Not fileName.StartsWith(System.IO.Path.DirectorySeparatorChar) Then
                fileName = relativePath + System.IO.Path.DirectorySeparatorChar + fileName
            Else
                fileName = relativePath + fileName
            End If
        End If

        Return fileName
    End Function


    ''' <summary>
    ''' To get the Standard dimension name in an array  
    ''' </summary>
    ''' <value>String Array of Windoow Dimension Name</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property StandardWindowDimensionNames As String()
        Get
            ' The bound 23 gives 24 slots, matching the 24 names. Several names are split across
            ' lines with &, so Frame Short and " Side" join into Frame Short Side, with the space
            ' carried by the second part.
            Return New String(23) {"Frame Width", "Frame Height", "Slab Width", "Slab Height", "Frame Short" &
                " Side", "Frame Head Length", "Frame Sill Length", "Frame Left Head Length", "Frame Right" &
                " Head Length", "Frame Pitch Offset", "Frame Pitched Head Length", "Frame Major Angle", "Frame Minor" &
                " Angle", "Frame Pitch Angle", "Frame Radius", "Frame Minor Radius", "Frame Major Radius",
                "Frame X-Axis", "Frame Y-Axis", "Frame Radius Point Offset", "Sash Split", "Custom Sash Split", "Opening Width", "Opening Height"}
        End Get
    End Property


    ''' <summary>
    ''' To get the Standard dimension name in an array  
    ''' </summary>
    ''' <value>String Array of Windoow Set Dimension Name</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property StandardWindowsetDimensionNames As String()
        Get
            ' e.g. TipToTip StartX TipToTip StartY TipToTip Width TipToTip Height TipToTip Short Side
            Dim dimsTipToTipAttributes As New List(Of String)(9) From {
                "TipToTip StartX",
                "TipToTip StartY",
                "TipToTip Width",
                "TipToTip Height",
                "TipToTip Short Side",
                "TipToTip Head Length",
                "TipToTip Radius",
                "TipToTip Minor Radius",
                "TipToTip Major Radius"
            }

            ' Starts with 16 overall, roof pitch and measurement-type names, then gains the 9
            ' TipToTip attributes and 9 times 7 formatted combinations, 88 names in all; the
            ' constructor argument is only an initial capacity.
            Dim dims = New List(Of String)(83) From {
                "Overall Frame Width",
                "Overall Frame Height",
                "Overall Frame Short Side",
                "Overall Frame Head Length",
                "Overall Frame Sill Length",
                "Overall Frame Left Head Length",
                "Overall Frame Right Head Length",
                "Overall Frame Radius",
                "Overall Frame Minor Radius",
                "Overall Frame Major Radius",
                "Overall Call Width",
                "Overall Call Height",
                "Roof Pitch Entry",
                "Roof Pitch Rise",
                "Roof Pitch Run",
                "TipToTip Measurement Type"
            }
            dims.AddRange(dimsTipToTipAttributes)

            Dim tipToTipMeasurementTypes As New List(Of String)(7) From {
                "Rough Opening",
                "Brickmould",
                "Masonry",
                "Inside Jamb",
                "Glass",
                "Custom1",
                "Custom2"
            }

            ' The attribute loop is the outer one, so all 7 measurement types for TipToTip StartX
            ' come before those for TipToTip StartY; FormatTipToTipDimensionName decides each
            ' name's exact text.
            For Each dimTipToTipAttribute As String In dimsTipToTipAttributes
                For Each tipToTipMeasurementType As String In tipToTipMeasurementTypes
                    dims.Add(QnAHelpers.FormatTipToTipDimensionName(dimTipToTipAttribute, tipToTipMeasurementType, True))
                Next
            Next

            Return dims.ToArray()
        End Get
    End Property
    Public Shared Function GetEntryDoorSlabDefinitionParameters(unit As AWindow) As EntryDoorSlabDefinitionLookupParameters
        ' A null unit still yields a parameters object, with GroupId and GroupSizeType left at
        ' their defaults.
        If unit Is Nothing Then Return New EntryDoorSlabDefinitionLookupParameters()

        Dim params = New EntryDoorSlabDefinitionLookupParameters()
        params.GroupId = unit.EntryDoorGroupID
        ' The size type is looked up through the unit's data access, using the group id assigned
        ' on the line above.
        params.GroupSizeType = unit.DataAccess.GetEntryDoorGroupSizeType(unit.EntryDoorGroupID)

        Return params
    End Function


    ''' <summary>
    ''' Each single-argument constructor fills only its own field and leaves the other two Nothing,
    ''' so consumers must check which source is present. As a structure, it is copied on assignment
    ''' and when returned from a property.
    ''' </summary>
    Public Structure MetaLimitationRequiredData
        Public SourceWindow As AWindow
        Public SourceWindowset As AWindowset
        Public SourceGlass As Glass

        Public Sub New(NewSourceWindow As AWindow)
            SourceWindow = NewSourceWindow
        End Sub

        Public Sub New(NewSourceWindowset As AWindowset)
            SourceWindowset = NewSourceWindowset
        End Sub

        Public Sub New(NewSourceGlass As Glass)
            SourceGlass = NewSourceGlass
        End Sub

        Public Sub New(NewSourceWindow As AWindow, NewSourceWindowset As AWindowset, NewSourceGlass As Glass)
            SourceWindow = NewSourceWindow
            SourceWindowset = NewSourceWindowset
            SourceGlass = NewSourceGlass
        End Sub
    End Structure


    Partial Public Class LimitationMetaData
        Private iID As Integer = -1
        Private sName As String = String.Empty
        ''' <summary>
        ''' Starts as a structure with all three sources Nothing until the constructor replaces it.
        ''' </summary>
        Private oRequiredData As New SharedLibrary.MetaLimitationRequiredData

        ''' <summary>
        ''' Defaults are General for the type, NotSet for the general and standard types, Warning
        ''' for the level and Restrict for the limitation type.
        ''' </summary>
        Private oType As SharedLibrary.MetaLimitationTypes = MetaLimitationTypes.General
        Private oGeneralType As SharedLibrary.GeneralLimitationType = GeneralLimitationType.NotSet
        Private oStandardType As SharedLibrary.StandardLimitations = StandardLimitations.NotSet
        Private sCustomCompareStringValue As String = String.Empty
        ''' <summary>
        ''' Minus one marks the numeric compare and source values as unset, and empty strings do the
        ''' same for the text fields.
        ''' </summary>
        Private fCustomCompareFloatValue As Single = -1
        Private dGeneralCompairValue As Double = -1
        Private dGeneralSourceValue As Double = -1
        Private sGeneralSourceName As String = String.Empty
        Private oGeneralSourceObject As Object = Nothing
        Private oGeneralLimitationLevel As LimitationLevels = LimitationLevels.Warning
        Private oGeneralLimitationType As LimitationTypes = LimitationTypes.Restrict

        ''' <summary>
        ''' A public field with no default; the constructor does not set it.
        ''' </summary>
        Public oDataAccess As WeltaRia.Data.IDataAccess

        Private sLimitationMessage As String = String.Empty

        Public Sub New(SourceRequiredData As SharedLibrary.MetaLimitationRequiredData)
            Me.oRequiredData = SourceRequiredData
        End Sub

        ''' <summary>
        ''' Because the value is a structure, the getter hands out a copy, so changing a source
        ''' means assigning a whole new value through the setter.
        ''' </summary>
        Public Property RequiredData() As SharedLibrary.MetaLimitationRequiredData
            Get
                Return oRequiredData
            End Get
            Set(value As SharedLibrary.MetaLimitationRequiredData)
                oRequiredData = value
            End Set
        End Property

        Public Property ID As Integer
            Get
                Return iID
            End Get
            Set(value As Integer)
                iID = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return sName
            End Get
            Set(value As String)
                sName = value
            End Set
        End Property

        Public Property Type As SharedLibrary.MetaLimitationTypes
            Get
                Return oType
            End Get
            Set(value As SharedLibrary.MetaLimitationTypes)
                oType = value
            End Set
        End Property
        Public Property GeneralType As SharedLibrary.GeneralLimitationType
            Get
                Return oGeneralType
            End Get
            Set(value As SharedLibrary.GeneralLimitationType)
                oGeneralType = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only from outside; only code inside the class can change oStandardType, which
        ''' starts as NotSet.
        ''' </summary>
        Public ReadOnly Property StandardType As SharedLibrary.StandardLimitations
            Get
                Return oStandardType
            End Get
        End Property
        Public Property GeneralCompairValue As Double
            Get
                Return dGeneralCompairValue
            End Get
            Set(value As Double)
                dGeneralCompairValue = value
            End Set
        End Property
        Public Property GeneralSourceValue As Double
            Get
                Return dGeneralSourceValue
            End Get
            Set(value As Double)
                dGeneralSourceValue = value
            End Set
        End Property
        Public Property CustomCompareStringValue As String
            Get
                Return sCustomCompareStringValue
            End Get
            Set(value As String)
                sCustomCompareStringValue = value
            End Set
        End Property

        Public Property CustomCompareFloatValue As Single
            Get
                Return fCustomCompareFloatValue
            End Get
            Set(value As Single)
                fCustomCompareFloatValue = value
            End Set
        End Property

        Public Property LimitationMessage As String
            Get
                Return sLimitationMessage
            End Get
            Set(value As String)
                sLimitationMessage = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only like StandardType and starts as Nothing; its type is Object, so callers must
        ''' cast it before use.
        ''' </summary>
        Public ReadOnly Property GeneralSourceObject As Object
            Get
                Return oGeneralSourceObject
            End Get
        End Property
    End Class

End Class
