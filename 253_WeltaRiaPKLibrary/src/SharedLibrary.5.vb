Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports ZALDETIA.CADInterface
Imports DorroTo.RenderControl.Primes
Imports System.Linq.Enumerable
Imports System.Linq.Expressions
Imports System.Linq.Queryable
Imports System.Xml.Serialization
Imports ZALDETIA.Boms


Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary

#Region "Miscellaneous/New"

    ''' <summary>
    ''' Will look at the standard dimensions "TipToTip Measurement Type" and return the <see cref="TipToTipTypes" /> corresponding to the answer.
    ''' </summary>
    ''' <param name="Dimensions">The <see cref="DimensionList" /> to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTipToTipType(ByVal Dimensions As DimensionList) As TipToTipTypes
        Dim temp As String = String.Empty
        If Not Dimensions Is Nothing Then
            Dim [dim] As Dimension = Dimensions.Item("TipToTip Measurement Type")
            If Not [dim] Is Nothing Then
                Dim ans As Answer = [dim].CurrentAnswer
                ' When there is no current answer or it is blank, the first visible non-blank
                ' answer in list order is used instead.
                If ans Is Nothing OrElse ans.IsBlankAnswer Then
                    Dim AnwsList As AnswerList = [dim].Answers
                    If Not AnwsList Is Nothing Then
                        For Each a As Answer In AnwsList
                            If a.Visible AndAlso Not a.IsBlankAnswer Then
                                temp = a.BackendName
                                Exit For
                            End If
                        Next
                    End If
                Else
                    temp = ans.BackendName
                End If
            End If
        End If
        ' When no dimension or usable answer is found, an empty string is passed to the String
        ' overload.
        Return GetTipToTipType(temp)
    End Function

    ''' <summary>
    ''' Looks at the supplied <see cref="AWindow" /> and returns the <see cref="Template.ComboID" /> associated with the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="SeriesID">Series ID.</param>
    ''' <param name="ProductType">Product Type.</param>
    ''' <param name="Shape">Shape.</param>
    ''' <param name="BaseProductType">Base Product Type.</param>
    ''' <param name="ProductConfiguration">Product Configuration.</param>
    ''' <returns>A string matching the Template.ComboID that an <see cref="AWindow" /> with the passed attributes would have.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTemplateComboID(ByVal SeriesID As Integer, ByVal ProductType As ProductTypes, ByVal Shape As WindowTypes, ByVal BaseProductType As ProductTypes, ByVal ProductConfiguration As ProductConfigurations) As String
        ' The codes are joined in the fixed order series, product type, shape, base product
        ' type, configuration, with no separator. Changing that order changes every ID
        ' produced. Example: series 12, product type 3, shape 1, base product type 3 and
        ' configuration 0 give "123130".
        Dim temp(4) As String
        temp(0) = SeriesID.ToString
        ' Enum values are written as their integer codes, not as their names.
        temp(1) = CInt(ProductType).ToString
        temp(2) = CInt(Shape).ToString
        temp(3) = CInt(BaseProductType).ToString
        temp(4) = CInt(ProductConfiguration).ToString
        Return String.Concat(temp)
    End Function

    ''' <summary>
    ''' Looks at the supplied <see cref="AWindow" /> and returns the <see cref="Template.ComboID" /> associated with the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="SourceWindow">Window.</param>
    ''' <returns>A string matching the Template.ComboID that the passed <see cref="AWindow" /> would have.</returns>
    ''' <remarks>Calls GetTemplateComboID using properties of the window.</remarks>
    Public Shared Function GetTemplateComboID(ByVal SourceWindow As AWindow) As String
        Return GetTemplateComboID(SourceWindow.SeriesID, SourceWindow.ProductType, SourceWindow.WindowType, SourceWindow.BaseProductType, SourceWindow.ProductConfiguration)
    End Function

    ''' <summary>
    ''' Produces a sub-unit/sub-sub-unit conversion of a unit for later addition/replacement
    ''' </summary>
    ''' <param name="SourceWindow">Window to convert from (never modified)</param>
    ''' <returns>A new <see cref="AWindow" /> without any drawings or marks but with key data from <paramref name="SourceWindow" /></returns>
    ''' <remarks>Created for converting TandemFeedback plans into regular plans; TandemFeedback treats TandemWindows as though they were DIVUnits (and stores dimensions on their subunits).  This is a confusing system; when moving between TandemFeedback and regular 'This essentially collapses down the TandemWindows into DIVUnits with only sit dimensions'</remarks>
    Public Shared Function GenerateStandardWindowFromSubUnit(ByVal SourceWindow As AWindow) As AWindow
        ' The result is a clone of SourceWindow with its dimensions emptied. Only visible
        ' Glass Width and Glass Height come back, renamed Frame Width and Frame Height. Every
        ' other dimension, and any hidden one, is dropped.
        Dim Output As AWindow = CType(SourceWindow.Clone(), AWindow)
        Output.Dimensions.Clear()
        For Each [dim] As Dimension In SourceWindow.Dimensions
            ' Both converters call IsDimensionVisible with True as the second argument, so
            ' they filter dimensions the same way.
            If QnAHelpers.IsDimensionVisible([dim], True) Then
                Select Case [dim].BackendName
                    Case "Glass Width" : Output.Dimensions.Add(GenerateDimension("Frame Width", "Frame Width", QuestionTypes.NumberSpinner, MeasurementTypes.Width, [dim].Value))
                    Case "Glass Height" : Output.Dimensions.Add(GenerateDimension("Frame Height", "Frame Height", QuestionTypes.NumberSpinner, MeasurementTypes.Height, [dim].Value))
                End Select
            End If
        Next
        Return Output
    End Function

    ''' <summary>
    ''' Produces a set-unit/sub-unit conversion of a unit for equivalent TandemFeedback tandem window.
    ''' </summary>
    ''' <param name="SourceWindow">Window to convert from (never modified)</param>
    ''' <returns>A new <see cref="AWindow" /> without any drawings or marks but with key data from <paramref name="SourceWindow" /></returns>
    ''' <remarks>Created for converting TandemFeedback plans into regular plans; TandemFeedback treats TandemWindows as though they were DIVUnits (and stores dimensions on their subunits).<br/>
    ''' This is a confusing system; when moving between TandemFeedback and regular 'This essentially collapses down the TandemWindows into DIVUnits with only sit dimensions'</remarks>
    Public Shared Function GenerateWindowsetFromWindow(ByVal SourceWindow As AWindow) As AWindowset
        ' The set gets a fresh Guid rather than the window's ID. Only visible Frame Width and
        ' Frame Height carry over, as Overall Frame Width and Overall Frame Height.
        Dim windSet As New Windowset(SourceWindow.DataAccess)
        windSet.ID = Guid.NewGuid
        windSet.StartX = SourceWindow.StartX
        windSet.StartY = SourceWindow.StartY
        For Each [dim] As Dimension In SourceWindow.Dimensions
            If QnAHelpers.IsDimensionVisible([dim], True) Then
                Select Case [dim].BackendName
                    Case "Frame Width" : windSet.Dimensions.Add(GenerateDimension("Overall Frame Width", "Overall Frame Width", QuestionTypes.NumberSpinner, MeasurementTypes.Width, [dim].Value))
                    Case "Frame Height" : windSet.Dimensions.Add(GenerateDimension("Overall Frame Height", "Overall Frame Height", QuestionTypes.NumberSpinner, MeasurementTypes.Height, [dim].Value))
                End Select
            End If
        Next
        ' Width and Height are copied straight from the window, not derived from the
        ' dimensions.
        windSet.Width = SourceWindow.Width
        windSet.Height = SourceWindow.Height
        ' Each sub-unit becomes a window of the set through GenerateStandardWindowFromSubUnit,
        ' so its glass sizes become frame sizes.
        For Each subU As AWindow In SourceWindow.SubUnits
            windSet.Windows.Add(GenerateStandardWindowFromSubUnit(subU))
        Next
        Return windSet
    End Function

    ''' <summary>
    ''' Creates a new <see cref="Dimension" /> object and populates it with the appropriate information.
    ''' </summary>
    ''' <param name="BackendName">The backend name the Dimension needs to have.</param>
    ''' <param name="DisplayName">The display name the Dimension needs to have.</param>
    ''' <returns>A dimension object.</returns>
    ''' <remarks>Called ProductKnowledgeBuilder.GenerateQuestion method to create the dimension.</remarks>
    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String) As Dimension
        ' The shorter overloads make the dimension hidden, with no UOM conversion, Order -1,
        ' CommonLogicValues.None, unlocked and left out of attribute display.
        Return GenerateDimension(BackendName, DisplayName, False, -1, False, QuestionTypes.NumberSpinner, MeasurementTypes.ManualEntry, -1, CommonLogicValues.None, False, False)

    End Function

    ''' <summary>
    ''' Creates a new <see cref="Dimension" /> object and populates it with the appropriate information.
    ''' </summary>
    ''' <param name="BackendName">The backend name the Dimension needs to have.</param>
    ''' <param name="DisplayName">The display name the Dimension needs to have.</param>
    ''' <param name="QuestionType">The Question Type that this dimension should be.</param>
    ''' <returns>A dimension object.</returns>
    ''' <remarks>Called ProductKnowledgeBuilder.GenerateQuestion method to create the dimension.</remarks>
    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal QuestionType As QuestionTypes) As Dimension
        Return GenerateDimension(BackendName, DisplayName, False, -1, False, QuestionType, MeasurementTypes.ManualEntry, -1, CommonLogicValues.None, False, False)
    End Function

    ''' <summary>
    ''' Creates a new <see cref="Dimension" /> object and populates it with the appropriate information.
    ''' </summary>
    ''' <param name="BackendName">The backend name the Dimension needs to have.</param>
    ''' <param name="DisplayName">The display name the Dimension needs to have.</param>
    ''' <param name="QuestionType">The Question Type that this dimension should be.</param>
    ''' <param name="MeasurementType">The Measurement Type that this Dimension should be.</param>
    ''' <returns>A dimension object.</returns>
    ''' <remarks>Called ProductKnowledgeBuilder.GenerateQuestion method to create the dimension.</remarks>
    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal QuestionType As QuestionTypes, ByVal MeasurementType As MeasurementTypes) As Dimension
        Return GenerateDimension(BackendName, DisplayName, False, -1, False, QuestionType, MeasurementType, -1, CommonLogicValues.None, False, False)
    End Function

    ''' <summary>
    ''' Creates a new <see cref="Dimension" /> object and populates it with the appropriate information.
    ''' </summary>
    ''' <param name="BackendName">The backend name the Dimension needs to have.</param>
    ''' <param name="DisplayName">The display name the Dimension needs to have.</param>
    ''' <param name="QuestionType">The Question Type that this dimension should be.</param>
    ''' <param name="MeasurementType">The Measurement Type that this Dimension should be.</param>
    ''' <param name="DefaultValue">The Default Value that this Dimension should have.</param>
    ''' <returns>A dimension object.</returns>
    ''' <remarks>Called ProductKnowledgeBuilder.GenerateQuestion method to create the dimension.</remarks>
    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal QuestionType As QuestionTypes, ByVal MeasurementType As MeasurementTypes, ByVal DefaultValue As Single) As Dimension
        Return GenerateDimension(BackendName, DisplayName, False, DefaultValue, False, QuestionType, MeasurementType, -1, CommonLogicValues.None, False, False)
    End Function

    ''' <summary>
    ''' Creates a new <see cref="Dimension" /> object and populates it with the appropriate information.
    ''' </summary>
    ''' <param name="BackendName">The backend name the Dimension needs to have.</param>
    ''' <param name="DisplayName">The display name the Dimension needs to have.</param>
    ''' <param name="Visible">The visibility of the Dimension.</param>
    ''' <param name="DefaultValue">The Dimension's Default Value.</param>
    ''' <param name="ConvertUOM">Whether or not the Dimension can convert UOM's.</param>
    ''' <param name="QuestionType">The Question Type that this dimension should be.</param>
    ''' <param name="MeasurementType">The Measurement Type that this Dimension should be.</param>
    ''' <param name="Order">The Order of the Dimension.</param>
    ''' <param name="CommonLogicValue">The Common Logic value associated with this Dimension.</param>
    ''' <param name="Locked">Whether the dimension is locked or not.</param>
    ''' <param name="IncludeInAttrDisplay">Whether the dimension is included in attribute display or not.</param>
    ''' <returns>A dimension object.</returns>
    ''' <remarks>Called ProductKnowledgeBuilder.GenerateQuestion method to create the dimension.</remarks>
    Public Shared Function _
        GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal Visible As Boolean, _
                          ByVal DefaultValue As Single, ByVal ConvertUOM As Boolean, _
                          ByVal QuestionType As QuestionTypes, ByVal MeasurementType As MeasurementTypes, ByVal Order As Integer, _
                          ByVal CommonLogicValue As CommonLogicValues, ByVal Locked As Boolean, _
                          ByVal IncludeInAttrDisplay As Boolean) As Dimension
        Dim DimensionToAdd As New Dimension
        DimensionToAdd.BackendName = BackendName
        DimensionToAdd.DisplayName = DisplayName
        DimensionToAdd.Visible = Visible
        DimensionToAdd.Value = DefaultValue
        DimensionToAdd.ConvertUOM = ConvertUOM
        DimensionToAdd.QuestionType = QuestionType
        DimensionToAdd.MeasurementKind = MeasurementType
        DimensionToAdd.Order = Order
        DimensionToAdd.CommonLogicValue = CommonLogicValue
        DimensionToAdd.Locked = Locked
        DimensionToAdd.IncludeInAttributeDisplay = IncludeInAttrDisplay

        Return DimensionToAdd
    End Function

    ''' <summary>
    ''' Adds and starts a named timer in PerformanceList. If a counter with the same base name
    ''' already exists, the new one gets a " -- n" suffix so its name differs from that counter.
    ''' </summary>
    Public Shared Function StartPerformanceCounter(ByVal Name As String, ByVal Description As String, ByVal PerformanceList As ZALDETIA.CommonLibrary.ParadigmPerformanceList) As ZALDETIA.CommonLibrary.ParadigmPerformance
        Dim counter As CommonLibrary.ParadigmPerformance = Nothing

        If Not IsNothing(PerformanceList) Then
            Dim Found As Boolean = False
            Dim PerfItemNumber As String = ""

            'See if there is at least one performance counter with the same name as the desired one
            'If there is, will need to figure out the ending number to use for the performance counter
            For Each myItem As CommonLibrary.ParadigmPerformance In PerformanceList
                'Check for whether or not the box counter has an item number
                If myItem.Name.LastIndexOf(" -- ") > 0 Then
                    'Box counter has an item number, grab name and remove item number
                    If myItem.Name.Remove(myItem.Name.LastIndexOf(" -- "), myItem.Name.Length - myItem.Name.LastIndexOf(" -- ")) = Name Then
                        'Found at least one performance counter with the specified name
                        Found = True
                        ' The suffix is taken from the last matching counter in list order,
                        ' not from the highest number seen.
                        PerfItemNumber = myItem.Name.Substring(myItem.Name.LastIndexOf(" -- ") + " -- ".Length)
                        ' A numeric suffix is incremented, so "Load -- 3" leads to "Load --
                        ' 4". A non-numeric suffix is reused unchanged.
                        If IsNumeric(PerfItemNumber) Then
                            PerfItemNumber = CStr(CInt(PerfItemNumber) + 1)
                        End If
                    End If
                Else
                    'Box counter doesn't have an item number, can just compare name
                    If myItem.Name = Name Then
                        'Found at least one performance counter with the specified name
                        Found = True
                        ' An unsuffixed match counts as number 0, so the next counter with
                        ' that name becomes "Name -- 1".
                        PerfItemNumber = "1"
                    End If
                End If
            Next

            'Add new box counter with specified name and description
            counter = PerformanceList.AddCounter(Name, Description)

            'If found, then there is at least one performance counter with the same name as the desired one
            'Make the new performance counter have a suffix determined above to make its name unique
            If Found Then
                counter.Name &= " -- " & PerfItemNumber
            End If

            'Start counter
            counter.Start()
        End If

        ' Returns Nothing when PerformanceList is Nothing, and in that case no counter is
        ' started.
        Return counter
    End Function

    ''' <summary>
    ''' Stops every counter whose name equals Name exactly. A base name does not stop its
    ''' suffixed copies. Always returns True, even when nothing matched or the list is Nothing.
    ''' </summary>
    Public Shared Function p_StopPerformanceCounter(ByVal Name As String, ByVal PerformanceList As ZALDETIA.CommonLibrary.ParadigmPerformanceList) As Boolean
        If Not IsNothing(PerformanceList) Then
            For Each counter As CommonLibrary.ParadigmPerformance In PerformanceList
                If counter.Name = Name Then
                    counter.Stop()
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Matches by the counter's name, not by reference. Returns False only when
    ''' PerformanceCounter is Nothing.
    ''' </summary>
    Public Shared Function StopPerformanceCounter(ByVal PerformanceCounter As CommonLibrary.ParadigmPerformance, ByVal PerformanceList As ZALDETIA.CommonLibrary.ParadigmPerformanceList) As Boolean
        If Not IsNothing(PerformanceCounter) Then
            Return p_StopPerformanceCounter(PerformanceCounter.Name, PerformanceList)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gets all sub-unit objects of the specified <see cref="AWindowGroup" />, including sub-<see cref="AWindowGroup" />s, <see cref="AWindowset" />s and <see cref="AWindow" />s, and adds them to an array.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllWindowObjects(ByVal SourceWindowGroup As AWindowGroup) As AWindow()
        ' The walk is depth-first: each sub-unit comes right before its own nested sub-units.
        ' All sub-units come first, then the windows of each window-set. The window-set
        ' objects themselves are not in the result, and nothing is de-duplicated.
        Dim temp As New List(Of AWindow)  'will contain all window objects

        'Add all sub-unit windows and all window objects of each sub-unit
        For Each win As AWindow In SourceWindowGroup.SubUnits
            temp.Add(win)
            temp.AddRange(GetAllWindowObjects(win))
        Next

        'Add all window objects of each window-set
        For Each winset As AWindowset In SourceWindowGroup.WindowSets
            temp.AddRange(GetAllWindowObjects(winset))
        Next

        Return temp.ToArray
    End Function

    Public Shared Function GetAllWindowObjects(ByVal SourceWindowset As AWindowset) As AWindow()
        ' The set's sub-units are listed before its Windows, each followed by its nested
        ' sub-units.
        Dim temp As New List(Of AWindow)  'will contain all window objects

        'Add all sub-unit windows and all window objects of each sub-unit
        For Each win As AWindow In SourceWindowset.SubUnits
            temp.Add(win)
            temp.AddRange(GetAllWindowObjects(win))
        Next

        'Add all windows and all window objects of each window
        For Each win As AWindow In SourceWindowset.Windows
            temp.Add(win)
            temp.AddRange(GetAllWindowObjects(win))
        Next

        Return temp.ToArray
    End Function

    ''' <summary>
    ''' Only SubUnits are followed and the window itself is not included, so a unit with no
    ''' sub-units gives an empty array.
    ''' </summary>
    Public Shared Function GetAllWindowObjects(ByVal SourceWindow As AWindow) As AWindow()
        Dim temp As New List(Of AWindow)  'will contain all window objects

        'Add all sub-unit windows and all window objects of each sub-unit
        For Each win As AWindow In SourceWindow.SubUnits
            temp.Add(win)
            temp.AddRange(GetAllWindowObjects(win))
        Next

        Return temp.ToArray

    End Function

    ''' <summary>
    ''' Marked obsolete with error set to True, so any call to CompressString or
    ''' DecompressString fails to compile.
    ''' </summary>
    <Obsolete("CompressString and DecompressString are no longer supported, since they are unused by standard PK and had bugs (added a null character to the string).", True)>
    Public Shared Function CompressString(ByVal SourceString As String) As String
        Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(SourceString)

        Dim gzipArchive As New MemoryStream
        ' leaveOpen is True so gzipArchive stays readable after the Using block disposes the
        ' gzip stream. Disposing that stream first writes out the remaining compressed data.
        Dim gzipStream As New IO.Compression.GZipStream(gzipArchive, IO.Compression.CompressionMode.Compress, True)
        Using gzipStream
            gzipStream.Write(byteArray, 0, byteArray.Length)
        End Using

        ' Rewinds to the start before the compressed bytes are read back.
        gzipArchive.Position = 0

        Dim decompressedBytes As New MemoryStream
        Dim compressedBytes(CInt(gzipArchive.Length)) As Byte
        gzipArchive.Read(compressedBytes, 0, compressedBytes.Length)

        Dim uncompressedBytes(compressedBytes.Length + 4) As Byte
        Buffer.BlockCopy(compressedBytes, 0, uncompressedBytes, 4, compressedBytes.Length)
        ' The first four bytes hold the uncompressed UTF-8 length from BitConverter, in the
        ' machine's byte order. The gzip data starts at offset 4.
        Buffer.BlockCopy(BitConverter.GetBytes(byteArray.Length), 0, uncompressedBytes, 0, 4)
        Return Convert.ToBase64String(uncompressedBytes)
    End Function

    <Obsolete("CompressString and DecompressString are no longer supported, since they are unused by standard PK and had bugs (added a null character to the string).", True)>
    Public Shared Function DecompressString(ByVal SourceString As String) As String
        Dim compressedBytes() As Byte = Convert.FromBase64String(SourceString)
        Using decompressedBytes As New MemoryStream
            ' Reads the four-byte length prefix written by CompressString. Only the bytes
            ' after the prefix are copied into the stream for decompression.
            Dim dataLength As Integer = BitConverter.ToInt32(compressedBytes, 0)

            decompressedBytes.Write(compressedBytes, 4, compressedBytes.Length - 4)
            Dim outBuffer(dataLength) As Byte
            decompressedBytes.Position = 0

            Using gzipStream As New IO.Compression.GZipStream(decompressedBytes, IO.Compression.CompressionMode.Decompress)
                gzipStream.Read(outBuffer, 0, outBuffer.Length)
            End Using

            Return System.Text.Encoding.UTF8.GetString(outBuffer)
        End Using
    End Function

    ''' <summary>
    ''' Returns the value of the requested Bill of Material attribute using provided SourceDataAccess, GroupID and BOM Named Attribute
    ''' if the Bill of Material defines them. If they are undefined then it returns an empty string.
    ''' </summary>
    ''' <param name="SourceDataAccess">An IDataAccess object allowing access to the attributes.</param>
    ''' <param name="GroupID">Group ID.</param>
    ''' <param name="Fields">Attribute Named for each attribute to be included.</param>
    ''' <returns>An attribute string.</returns>
    ''' <remarks></remarks>
    Public Shared Function LookupBOMAttribute(ByVal SourceDataAccess As WeltaRia.Data.IDataAccess, ByVal GroupID As String, ByVal ParamArray Fields() As String) As String
        Dim result As String = ""
        Dim list(2) As String
        list(0) = ""
        list(1) = ""
        list(2) = ""
        Dim j As Integer = 1

        ' Fields are dealt round-robin into three slots. j cycles 1, 2, 3, so field i lands in
        ' list(i Mod 3). From the fourth field on, "||" goes before each value added to a
        ' slot. Example: Fields A, B, C, D, E give list(0) = "A||D", list(1) = "B||E" and
        ' list(2) = "C". With no fields, all three slots stay empty strings.
        For i As Integer = 0 To Fields.Length - 1
            If i > 2 Then
                list(j - 1) &= "||"
            End If
            list(j - 1) &= Fields(i)
            If ((i + 1) Mod 3) = 0 Then
                j = 1
            Else
                j += 1
            End If
        Next

        ' The three joined slots go to LookupAttribute in slot order, with GroupID last.
        result = SourceDataAccess.LookupAttribute(list(0), list(1), list(2), GroupID)

        Return result
    End Function

    ''' <summary>
    ''' Returns whether or not a window is region synced.
    ''' </summary>
    ''' <param name="SourceWindow">The <see cref="AWindow" /> object being checked.</param>
    ''' <param name="SyncLevel">The <see cref="ADPSyncLevels" /> portion of the sync setting being checked.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Shared Function IsWindowADPSynced(ByVal SourceWindow As AWindow, Optional ByVal SyncLevel As ADPSyncLevels = ADPSyncLevels.NotSpecified) As Boolean
        ' SourceWindow must not be Nothing. An ADP that is not an AAdvacnedDrawingParametric
        ' becomes Nothing through TryCast and counts as not synced.
        Return IsADPSynced(TryCast(SourceWindow.ADP, AAdvacnedDrawingParametric), SyncLevel)
    End Function

    ''' <summary>
    ''' Returns whether or not a WindowSet is region synced.
    ''' </summary>
    ''' <param name="SourceWindowset">The <see cref="AWindowset" /> object being checked.</param>
    ''' <param name="SyncLevel">The <see cref="ADPSyncLevels" /> portion of the sync setting being checked.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Shared Function IsWindowsetADPSynced(ByVal SourceWindowset As AWindowset, Optional ByVal SyncLevel As ADPSyncLevels = ADPSyncLevels.NotSpecified) As Boolean
        Return IsADPSynced(TryCast(SourceWindowset.ADP, AAdvacnedDrawingParametric), SyncLevel)
    End Function

    ''' <summary>
    ''' Returns whether or not a WindowGroup is region synced.
    ''' </summary>
    ''' <param name="SourceWindowGroup">The <see cref="AWindowGroup" /> object being checked.</param>
    ''' <param name="SyncLevel">The <see cref="ADPSyncLevels" /> portion of the sync setting being checked.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Shared Function IsWindowGroupADPSynced(ByVal SourceWindowGroup As AWindowGroup, Optional ByVal SyncLevel As ADPSyncLevels = ADPSyncLevels.NotSpecified) As Boolean
        Return IsADPSynced(TryCast(SourceWindowGroup.ADP, AAdvacnedDrawingParametric), SyncLevel)
    End Function

    ''' <summary>
    ''' Returns whether or not a Mull is region synced.
    ''' </summary>
    ''' <param name="SourceMull">The <see cref="Mull" /> object being checked.</param>
    ''' <param name="SyncLevel">The <see cref="ADPSyncLevels" /> portion of the sync setting being checked.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Shared Function IsMullADPSynced(ByVal SourceMull As Mull, Optional ByVal SyncLevel As ADPSyncLevels = ADPSyncLevels.NotSpecified) As Boolean
        Return IsADPSynced(TryCast(SourceMull.ADP, AAdvacnedDrawingParametric), SyncLevel)
    End Function

    Public Shared Function IsADPSynced(ByVal adp As AAdvacnedDrawingParametric, ByVal SyncLevel As ADPSyncLevels) As Boolean
        ' With no ADP, or with syncing disabled, every level returns False, including
        ' NotSpecified.
        If adp Is Nothing Then Return False
        If adp.SyncingEnabled = False Then Return False

        Select Case SyncLevel
            ' NotSpecified only asks whether syncing is enabled at all.
            Case ADPSyncLevels.NotSpecified : Return True
            Case ADPSyncLevels.SubUnits : Return adp.SyncSettings.SyncSubUnits
            Case ADPSyncLevels.Dimensions : Return adp.SyncSettings.SyncDimensions
            Case ADPSyncLevels.Questions : Return adp.SyncSettings.SyncQuestions
            Case ADPSyncLevels.Drawing : Return adp.SyncSettings.SyncDrawing
            Case ADPSyncLevels.DimensionFiltering : Return adp.SyncSettings.SyncDimensionFiltering
            ' Any level not listed above returns False.
            Case Else : Return False
        End Select
    End Function


    ''' <summary>
    ''' Sorts the passed list in place, so the caller's point order changes. An empty list gives
    ''' a new OverallSizeProperties with its default points.
    ''' </summary>
    Public Shared Function GetOAValues(ByVal points As List(Of WeltaRia.Point)) As OverallSizeProperties
        Dim sProps As New OverallSizeProperties()
        If points.Count > 0 Then
            ' The X extremes are read after sorting with CompareFirst, and the Y extremes
            ' after re-sorting with CompareSecond. The second sort must come after the X
            ' values are read.
            points.Sort(New PointComparer(PointComparer.CompareFirstType.CompareFirst))
            sProps.StartPoint.X = points(0).X
            sProps.EndPoint.X = points(points.Count - 1).X
            points.Sort(New PointComparer(PointComparer.CompareFirstType.CompareSecond))
            sProps.StartPoint.Y = points(0).Y
            sProps.EndPoint.Y = points(points.Count - 1).Y
        End If
        Return sProps
    End Function

    Public Shared Function GetOAValues(ByVal sourceWindowList As WindowList) As OverallSizeProperties
        Dim points As New List(Of WeltaRia.Point)
        For Each win As AWindow In sourceWindowList
            ' Both the start and end corners of each window are added so the extremes span
            ' every window.
            points.Add(New WeltaRia.Point(win.StartX, win.StartY))
            points.Add(New WeltaRia.Point(win.EndX, win.EndY))
        Next
        Return GetOAValues(points)
    End Function

    Public Shared Function GetOAValues(ByVal sourceCommon As MIREVELCommon) As OverallSizeProperties
        ' A Nothing source gives default properties instead of throwing.
        If sourceCommon Is Nothing Then Return New OverallSizeProperties()
        Return GetOAValues(sourceCommon.Windows)
    End Function

    Public Shared Function GetOAValues(ByVal layers As List(Of DorroTo.RenderControl.Primes.LayerContainer)) As OverallSizeProperties
        Dim points As New List(Of WeltaRia.Point)

        For Each cont As LayerContainer In layers
            If Not cont Is Nothing Then
                ' Both opposite corners of each container's Limits are added. Entries that are
                ' Nothing are skipped.
                points.Add(New WeltaRia.Point(cont.Limits.Right, cont.Limits.Bottom))
                points.Add(New WeltaRia.Point(cont.Limits.Left, cont.Limits.Top))
            End If
        Next

        Return GetOAValues(points)
    End Function

    ''' <summary>
    ''' Given a product type, returns the number of side lites.
    ''' </summary>
    ''' <param name="config">The product configuration to look into.</param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSideliteCount(ByVal config As ProductConfigurations) As Integer
        ' Only these two configurations have sidelites, and every other configuration returns
        ' 0.
        Select Case config
            Case ProductConfigurations.LSidelite : Return 1
            Case ProductConfigurations.LRSideliteCombo : Return 2
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Marked obsolete with error set to False, so callers only get a warning. An unknown
    ''' BrandID returns False.
    ''' </summary>
    <Obsolete("Replaced by WeltaRia.Data.IDataAccess.IsNomenclatureBrand (like Me.DataAccess.IsNomenclatureBrand).", False)>
    Public Shared Function IsNomenclatureBrand(ByVal BrandID As Integer, ByVal Config As WeltaRia.ParadigmPlusAppConfig) As Boolean
        Dim Result As Boolean = False
        With Config
            Dim tCBrand As ZALDETIA.CommonLibrary.Brands.Brand = .Brands.Find(BrandID)
            If Not tCBrand Is Nothing AndAlso tCBrand.DefinesNomenclature Then Result = True
        End With
        Return Result
    End Function

    ''' <summary>
    ''' Returns whether or not the Brand defines nomenclature.
    ''' </summary>
    ''' <param name="library">The library to check the current brand on.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsNomenclatureBrand(ByVal library As WeltaRia.VSAPKLibrary) As Boolean
        ' library must not be Nothing.
        Return library.DataAccess.IsNomenclatureBrand
    End Function

    Public Shared Function GetWallName(ByRef SourceWall As AWindowGroup) As String
        If Not SourceWall Is Nothing Then
            Dim ParentRoom As ARoom = SourceWall.Room()
            If Not ParentRoom Is Nothing Then
                ' WallNames is read at the wall's index in Walls, so the two lists must stay
                ' in the same order. Contains is checked first so IndexOf never gives -1 here.
                If ParentRoom.Walls.Contains(SourceWall) Then Return ParentRoom.WallNames(ParentRoom.Walls.IndexOf(SourceWall))
            End If
        End If
        ' Returned when the wall is Nothing, has no room, or is not one of its room's walls.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns -1 when actualSize is too small, 1 when it is too large and 0 when it is within
    ''' range. The sign of tolerance picks which check is used.
    ''' </summary>
    Public Shared Function DesiredSizeToleranceValidation(ByVal desiredSize As Single, ByVal actualSize As Single, ByVal tolerance As Single) As Integer

        ' if tolerance is >= 0 then we have a standard plan check...
        ' if actual is more than tolerance below desired ---> fails, so return -1
        ' else if actual is above desired ---> fails, so return 1
        ' else we're inside range, return 0

        ' else we have a calculated size tolerance check...
        ' if actual > (desired-tolerance) ---> fails, so return 1
        ' else if actual < (desired+tolerance) ---> fails, so return -1
        ' else we're inside range, return 0

        If tolerance >= 0 Then
            ' With a non-negative tolerance the accepted range is one-sided, from desiredSize
            ' - tolerance up to desiredSize. Example: with desired 36 and tolerance 0.5,
            ' actual 35.4 gives -1, 35.8 gives 0 and 36.2 gives 1. A tolerance of 0 accepts
            ' only actual equal to desired.
            If tolerance < (desiredSize - actualSize) Then
                Return -1
            ElseIf desiredSize < actualSize Then
                Return 1
            Else
                Return 0
            End If
        Else
            ' With a negative tolerance the range is symmetric around desiredSize. Example:
            ' with desired 36 and tolerance -0.5, actual above 36.5 gives 1, below 35.5 gives
            ' -1, and anything from 35.5 to 36.5 gives 0.
            If (desiredSize - tolerance) < actualSize Then
                Return 1
            ElseIf (desiredSize + tolerance) > actualSize Then
                Return -1
            Else
                Return 0
            End If
        End If

    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Question Number of Lites, its Glass's Questions Number of Rectangle Lites, Question Number of Radius Lites and Question Number of Spoke Lites will return the overall number of lites for the Window.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLites(ByVal unit As WeltaRia.AWindow) As Single
        ' Sums the per-glass count over every glass of the unit. A unit with no glass gives 0.
        Dim result As Single = 0
        For Each gl As WeltaRia.Glass In unit.glass
            result += GetNumberOfLites(unit, gl)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Question Number of Lites, its Glass's Questions Number of Rectangle Lites, Question Number of Radius Lites and Question Number of Spoke Lites will return the overall number of lites for the Window.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <param name="glass">The Glass to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLites(ByVal unit As WeltaRia.AWindow, ByVal glass As WeltaRia.Glass) As Single
        Dim result As Single = 0
        ' A glass with no questions counts as 0 lites.
        If glass.Questions.Count > 0 Then
            ' "Number of Lites" takes precedence. When that question exists, the per-shape
            ' counts below are ignored, even if its own value is 0 or less.
            Dim tQ As WeltaRia.Question = glass.Questions("Number of Lites")
            If Not tQ Is Nothing Then
                If tQ.CurrentFloatValue > 0 Then result = tQ.CurrentFloatValue
            Else
                ' Without an overall count, the rectangle, radius, spider and gothic counts
                ' are added together. A missing question or a value of 0 or less adds nothing.
                ' Example: 4 rectangle lites, 2 radius lites and no others give 6.
                tQ = glass.Questions("Number of Rectangle Lites")
                If Not tQ Is Nothing AndAlso tQ.CurrentFloatValue > 0 Then result += tQ.CurrentFloatValue

                tQ = glass.Questions("Number of Radius Lites")
                If Not tQ Is Nothing AndAlso tQ.CurrentFloatValue > 0 Then result += tQ.CurrentFloatValue

                tQ = glass.Questions("Number of Spider Lites")
                If Not tQ Is Nothing AndAlso tQ.CurrentFloatValue > 0 Then result += tQ.CurrentFloatValue

                tQ = glass.Questions("Number of Gothic Lites")
                If Not tQ Is Nothing AndAlso tQ.CurrentFloatValue > 0 Then result += tQ.CurrentFloatValue
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Glass's Questions Number of Rectangle Lites will return the overall number of for the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesRectangle(ByVal unit As WeltaRia.AWindow) As Single
        ' Sums the per-glass rectangle count. A unit with no glass gives 0.
        Dim result As Single = 0

        For Each gl As WeltaRia.Glass In unit.glass
            result += GetNumberOfLitesRectangle(unit, gl)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Glass's Questions Number of Rectangle Lites will return the overall number of for the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <param name="glass">The Glass to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesRectangle(ByVal unit As WeltaRia.AWindow, ByVal glass As WeltaRia.Glass) As Single
        Dim result As Single = 0

        ' Only "Number of Rectangle Lites" is read. A missing question or a value of 0 or less
        ' gives 0.
        Dim tQ As WeltaRia.Question = glass.Questions("Number of Rectangle Lites")
        If Not tQ Is Nothing AndAlso tQ.CurrentFloatValue > 0 Then result = tQ.CurrentFloatValue

        Return result
    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Glass's Questions Number of Radius Lites and Spoke Lites will return the overall number of for the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesRadius(ByVal unit As WeltaRia.AWindow) As Single
        ' Sums the per-glass radius count, which already has spokes taken off. A unit with no
        ' glass gives 0.
        Dim result As Single = 0

        For Each gl As WeltaRia.Glass In unit.glass
            result += GetNumberOfLitesRadius(unit, gl)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Glass's Questions Number of Radius Lites and Spoke Lites will return the overall number of for the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <param name="glass">The Glass to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesRadius(ByVal unit As WeltaRia.AWindow, ByVal glass As WeltaRia.Glass) As Single
        Dim result As Single = 0

        ' The GetNumberOfLitesSpoke count for the same glass is taken off the radius total.
        ' Example: 5 radius lites and 2 from GetNumberOfLitesSpoke give 3. When the radius
        ' question is missing or not positive, the result is 0 and nothing is subtracted.
        Dim tQ As WeltaRia.Question = glass.Questions("Number of Radius Lites")
        'refine to only count non-spokes
        If Not tQ Is Nothing AndAlso tQ.CurrentFloatValue > 0 Then result = tQ.CurrentFloatValue - GetNumberOfLitesSpoke(unit, glass)

        Return result
    End Function

    ''' <summary>
    ''' Using the given <see cref="AWindow" />'s Glass's Questions Number of Spoke Lites will return the overall number of for the <see cref="AWindow" />.
    ''' </summary>
    ''' <param name="unit">The <see cref="AWindow" /> to check.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberOfLitesSpoke(ByVal unit As WeltaRia.AWindow) As Single
        ' Sums the per-glass spoke count. A unit with no glass gives 0.
        Dim result As Single = 0

        For Each gl As WeltaRia.Glass In unit.glass
            result += GetNumberOfLitesSpoke(unit, gl)
        Next

        Return result
    End Function
#End Region

End Class
