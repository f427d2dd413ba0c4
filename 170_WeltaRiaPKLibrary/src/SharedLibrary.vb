' Keeps shared helpers for the window data model: custom property storage, flattening of window
' trees, conversion of a window into a windowset of standard windows, dimension factories, named
' performance counters, string compression and answer syncing between questions. Custom properties
' live in each object's PropertyBag under a key built from the object's ID, so Get and Set calls
' for one object share the same key. The tree walkers recurse through SubUnits, and through
' Windows for windowsets, and collect objects in pre-order. CompressString and DecompressString
' form a pair: the second reads the length prefix the first writes. The nested QnAHelpers class
' works on question and answer objects, matching values to answers or copying them from one window
' to another.
Option Explicit On
Option Strict On

Imports WeltaRia.Data
Imports System.Drawing
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary
Imports System.IO

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region "Global Shared Variables"

#End Region

#Region "CustomProperty"

    'Returns the custom property that is defined by the end user
    Public Shared Function GetCustomProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String) As Object
        ' The key joins the object's ID, the literal "CustomProperty" and the property name, so
        ' equal names on different objects never share an entry. For an ID g and the name "Color"
        ' the key is g & "CustomPropertyColor".
        Return GetPropertyBagItem(SourceWindow.PropertyBag, SourceWindow.ID.ToString() & "CustomProperty" & PropertyName)
    End Function

    Public Shared Function GetCustomProperty(ByVal SourceWindowset As AWindowset, ByVal PropertyName As String) As Object
        Return GetPropertyBagItem(SourceWindowset.PropertyBag, SourceWindowset.ID.ToString() & "CustomProperty" & PropertyName)
    End Function

    Public Shared Function GetCustomProperty(ByVal SourceWindowGroup As AWindowGroup, ByVal PropertyName As String) As Object
        Return GetPropertyBagItem(SourceWindowGroup.PropertyBag, SourceWindowGroup.ID.ToString() & "CustomProperty" & PropertyName)
    End Function

    Public Shared Function GetCustomProperty(ByVal SourceGrilleApp As AGrilleApp, ByVal PropertyName As String) As Object
        Return GetPropertyBagItem(SourceGrilleApp.PropertyBag, SourceGrilleApp.ID.ToString() & "CustomProperty" & PropertyName)
    End Function

    Public Shared Function GetCustomProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String) As Object
        Return GetPropertyBagItem(SourceGrillePattern.PropertyBag, SourceGrillePattern.ID.ToString() & "CustomProperty" & PropertyName)
    End Function

    'Sets the custom property that is defined by the end user
    Public Shared Sub SetCustomProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String, ByVal PropertyValue As Object)
        ' The window, windowset and group overloads hand the object itself to SetPropertyBagItem,
        ' while the grille app and grille pattern overloads hand it the object's PropertyBag. The
        ' key is built the same way as in GetCustomProperty, so a later Get with the same name
        ' finds this value.
        SetPropertyBagItem(SourceWindow, SourceWindow.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Sub SetCustomProperty(ByVal SourceWindowset As AWindowset, ByVal PropertyName As String, ByVal PropertyValue As Object)
        SetPropertyBagItem(SourceWindowset, SourceWindowset.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Sub SetCustomProperty(ByVal SourceWindowGroup As AWindowGroup, ByVal PropertyName As String, ByVal PropertyValue As Object)
        SetPropertyBagItem(SourceWindowGroup, SourceWindowGroup.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Sub SetCustomProperty(ByVal SourceGrilleApp As AGrilleApp, ByVal PropertyName As String, ByVal PropertyValue As Object)
        SetPropertyBagItem(SourceGrilleApp.PropertyBag, SourceGrilleApp.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Sub SetCustomProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String, ByVal PropertyValue As Object)
        SetPropertyBagItem(SourceGrillePattern.PropertyBag, SourceGrillePattern.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Sub SetCustomWindowProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String, ByVal PropertyValue As Object)
        ' Builds the same key as SetCustomProperty for a window, so GetCustomWindowProperty and
        ' GetCustomProperty both read what this writes.
        SetPropertyBagItem(SourceWindow, SourceWindow.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Sub SetCustomGrillePatternProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String, ByVal PropertyValue As Object)
        SetPropertyBagItem(SourceGrillePattern.PropertyBag, SourceGrillePattern.ID.ToString() & "CustomProperty" & PropertyName, PropertyValue)
    End Sub

    Public Shared Function GetCustomWindowProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String) As Object
        ' Reads the bag directly rather than through GetPropertyBagItem. It returns Nothing both
        ' when the bag is missing and when no value is stored under the key.
        If Not IsNothing(SourceWindow.PropertyBag) Then
            Dim oCustomPropertyValue As Object = SourceWindow.PropertyBag(SourceWindow.ID.ToString() & "CustomProperty" & PropertyName)
            If Not IsNothing(oCustomPropertyValue) Then
                Return oCustomPropertyValue
            End If
        End If
        Return Nothing
    End Function

    Public Shared Function GetCustomGrillePatternProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String) As Object
        ' Same lookup as GetCustomWindowProperty, using the grille pattern's bag and ID.
        If Not IsNothing(SourceGrillePattern.PropertyBag) Then
            Dim oCustomPropertyValue As Object = SourceGrillePattern.PropertyBag(SourceGrillePattern.ID.ToString() & "CustomProperty" & PropertyName)
            If Not IsNothing(oCustomPropertyValue) Then
                Return oCustomPropertyValue
            End If
        End If
        Return Nothing
    End Function

#End Region

#Region "Utilities"
    Public Shared Function GetAllSubUnits(ByVal SourceWindow As AWindow, ByVal TargetType As SubUnitTypes) As SubUnitList
        ' Depth-first and pre-order: the source comes first if its own type matches, then each
        ' sub-unit's matches in order. Recursion goes on below units that do not match, so a
        ' matching grandchild under a non-matching child is still found.
        Dim SubUnitListCopy As New SubUnitList
        If SourceWindow.SubUnitType = TargetType Then SubUnitListCopy.Add(SourceWindow)
        For Each SourceSubUnit As AWindow In SourceWindow.SubUnits
            SubUnitListCopy.AddRange(GetAllSubUnits(SourceSubUnit, TargetType))
        Next SourceSubUnit
        Return SubUnitListCopy
    End Function

#End Region

#Region "Custom Logic"
    Public Shared Function GetTipToTipType(ByVal TipToTipName As String) As TipToTipTypes
        ' The match is exact and case-sensitive. Any other text, including Nothing or an empty
        ' string, gives TipToTipTypes.None.
        Select Case TipToTipName
            Case "Brickmould" : Return TipToTipTypes.Brickmould
            Case "Rough Opening" : Return TipToTipTypes.RoughOpening
            Case "Glass" : Return TipToTipTypes.Glass
            Case "Custom1" : Return TipToTipTypes.Custom1
            Case "Custom2" : Return TipToTipTypes.Custom2
            Case Else : Return TipToTipTypes.None
        End Select
    End Function

    Public Shared Function GetTipToTipType(ByVal SourceWindowset As AWindowset) As TipToTipTypes
        ' Takes the backend name of the windowset's current answer to the "TipToTip Measurement
        ' Type" question and maps it with the string overload.
        Return GetTipToTipType(QnAHelpers.GetCurrentAnswersName(SourceWindowset, "TipToTip Measurement Type", NameTypes.BackendName))
    End Function

    Public Shared Function GetTemplateComboID(ByVal SeriesID As Integer, ByVal ProductType As ProductTypes, ByVal Shape As WindowTypes, ByVal BaseProductType As ProductTypes, ByVal ProductConfiguration As ProductConfigurations) As String
        ' VB array bounds are upper indexes, so this holds the five parts 0 to 4.
        Dim arrTempComboID(4) As String
        arrTempComboID(0) = SeriesID.ToString()
        arrTempComboID(1) = CType(ProductType, Integer).ToString()
        arrTempComboID(2) = CType(Shape, Integer).ToString()
        arrTempComboID(3) = CType(BaseProductType, Integer).ToString()
        arrTempComboID(4) = CType(ProductConfiguration, Integer).ToString()
        ' The parts are joined with no separator. SeriesID 12, ProductType 3, Shape 0,
        ' BaseProductType 3 and ProductConfiguration 1 give "123031".
        Return String.Concat(arrTempComboID)
    End Function

    Public Shared Function GetTemplateComboID(ByVal SourceWindow As AWindow) As String
        Return GetTemplateComboID(SourceWindow.SeriesID, SourceWindow.ProductType, SourceWindow.WindowType, SourceWindow.BaseProductType, SourceWindow.ProductConfiguration)
    End Function

    Public Shared Function GenerateStandardWindowFromSubUnit(ByVal SourceWindow As AWindow) As AWindow
        Dim TempStandardWindow As New Window()
        ' The first New Window() is replaced at once by the clone. The cast needs the clone to be
        ' a Window, or it throws InvalidCastException.
        TempStandardWindow = CType(SourceWindow.Clone(), Window)
        ' The cloned dimensions are dropped, so only the two frame dimensions built below remain.
        TempStandardWindow.Dimensions.Clear()
        For Each Dim1 As Dimension In SourceWindow.Dimensions
            If QnAHelpers.IsDimensionVisible(Dim1, True) Then
                Select Case Dim1.BackendName
                    ' A visible glass size becomes a frame size with the same value. For example,
                    ' a Glass Width of 36 becomes a Frame Width of 36. The overload used leaves
                    ' the new dimension not visible.
                    Case "Glass Width" : TempStandardWindow.Dimensions.Add(GenerateDimension("Frame Width", "Frame Width", QuestionTypes.Numeric, MeasurementTypes.Width, Dim1.Value))
                    Case "Glass Height" : TempStandardWindow.Dimensions.Add(GenerateDimension("Frame Height", "Frame Height", QuestionTypes.Numeric, MeasurementTypes.Height, Dim1.Value))
                End Select
            End If
        Next Dim1
        Return TempStandardWindow
    End Function

    Public Shared Function GenerateWindowsetFromWindow(ByVal SourceWindow As AWindow) As AWindowset
        Dim TempWindowset As New Windowset(SourceWindow.DataAccess)
        ' The windowset gets a new ID instead of the source's, so custom properties keyed by the
        ' window's ID do not carry over.
        TempWindowset.ID = Guid.NewGuid()
        TempWindowset.StartX = SourceWindow.StartX
        TempWindowset.StartY = SourceWindow.StartY
        For Each Dim1 As Dimension In SourceWindow.Dimensions
            If QnAHelpers.IsDimensionVisible(Dim1, True) Then
                Select Case Dim1.BackendName
                    ' A visible frame size of the source window becomes the overall frame size of
                    ' the windowset. Other dimensions are not copied.
                    Case "Frame Width" : TempWindowset.Dimensions.Add(GenerateDimension("Overall Frame Width", "Overall Frame Width", QuestionTypes.Numeric, MeasurementTypes.Width, Dim1.Value))
                    Case "Frame Height" : TempWindowset.Dimensions.Add(GenerateDimension("Overall Frame Height", "Overall Frame Height", QuestionTypes.Numeric, MeasurementTypes.Height, Dim1.Value))
                End Select
            End If
        Next Dim1
        TempWindowset.Width = SourceWindow.Width
        TempWindowset.Height = SourceWindow.Height
        ' Only direct sub-units become windows of the set. Deeper sub-units travel only inside
        ' each clone.
        For Each Win1 As AWindow In SourceWindow.SubUnits
            TempWindowset.Windows.Add(GenerateStandardWindowFromSubUnit(Win1))
        Next Win1
        Return TempWindowset
    End Function

    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String) As Object
        ' The short overloads fill in these defaults: not visible, value -1, no unit conversion,
        ' Numeric question, no measurement type, order -1, no common logic, unlocked and left out
        ' of the attribute display.
        Return GenerateDimension(BackendName, DisplayName, False, -1.0F, False, QuestionTypes.Numeric, MeasurementTypes.None, -1, CommonLogicValues.None, False, False)
    End Function

    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal QuestionType As QuestionTypes) As Object
        Return GenerateDimension(BackendName, DisplayName, False, -1.0F, False, QuestionType, MeasurementTypes.None, -1, CommonLogicValues.None, False, False)
    End Function

    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal QuestionType As QuestionTypes, ByVal MeasurementType As MeasurementTypes) As Object
        Return GenerateDimension(BackendName, DisplayName, False, -1.0F, False, QuestionType, MeasurementType, -1, CommonLogicValues.None, False, False)
    End Function

    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal QuestionType As QuestionTypes, ByVal MeasurementType As MeasurementTypes, ByVal DefaultValue As Single) As Object
        Return GenerateDimension(BackendName, DisplayName, False, DefaultValue, False, QuestionType, MeasurementType, -1, CommonLogicValues.None, False, False)
    End Function

    Public Shared Function GenerateDimension(ByVal BackendName As String, ByVal DisplayName As String, ByVal Visible As Boolean, ByVal DefaultValue As Single, ByVal ConvertUOM As Boolean, ByVal QuestionType As QuestionTypes, ByVal MeasurementType As MeasurementTypes, ByVal Order As Integer, ByVal CommonLogicValue As CommonLogicValues, ByVal Locked As Boolean, ByVal IncludeInAttrDisplay As Boolean) As Dimension
        ' Copies each argument onto a new Dimension with no checks. All the other overloads end
        ' here.
        Dim TempDimension As New Dimension()
        TempDimension.BackendName = BackendName
        TempDimension.DisplayName = DisplayName
        TempDimension.Visible = Visible
        TempDimension.Value = DefaultValue
        TempDimension.ConvertUOM = ConvertUOM
        TempDimension.QuestionType = QuestionType
        TempDimension.MeasurementKind = MeasurementType
        TempDimension.Order = Order
        TempDimension.CommonLogicValue = CommonLogicValue
        TempDimension.Locked = Locked
        TempDimension.IncludeInAttributeDisplay = IncludeInAttrDisplay
        Return TempDimension
    End Function
#End Region


#Region "Performance Analysis"

    Public Shared Function StartPerformanceCounter(ByVal Name As String, ByVal Description As String, ByVal PerformanceList As ParadigmPerformanceList) As ParadigmPerformance
        Dim returnPerformanceCounter As ParadigmPerformance = Nothing
        If Not IsNothing(PerformanceList) Then
            ' A new name that is already taken gets " -- n" appended, so p_StopPerformanceCounter
            ' can tell counters apart by name.
            Dim DupeNames = False
            Dim HighestNum As String = ""
            For Each PC As ParadigmPerformance In PerformanceList
                ' Only a " -- " found after position 0 counts as a suffix. A name that starts with
                ' it is compared whole in the ElseIf.
                If PC.Name.LastIndexOf(" -- ") > 0 Then
                    ' Strips everything from the last " -- " on, so "Load -- 2" becomes the base
                    ' "Load" and "A -- B -- 3" becomes "A -- B".
                    If PC.Name.Remove(PC.Name.LastIndexOf(" -- "), PC.Name.Length - PC.Name.LastIndexOf(" -- ")) = Name Then
                        DupeNames = True
                        ' HighestNum is overwritten by every match in list order, so the last
                        ' matching counter decides it. With "Load" then "Load -- 1" it ends as
                        ' "2". With "Load -- 5" then "Load" it ends as "1".
                        HighestNum = PC.Name.Substring(PC.Name.LastIndexOf(" -- ") + " -- ".Length)
                        If IsNumeric(HighestNum) Then
                            ' A suffix that is not numeric is kept as it is, so "Load -- x" leads
                            ' to a new "Load -- x".
                            HighestNum = CStr(CInt(HighestNum) + 1)
                        End If
                    End If
                ElseIf PC.Name = Name Then
                    DupeNames = True
                    HighestNum = "1"
                End If
            Next PC

            ' The scan runs before AddCounter, so the new counter is never compared with itself.
            ' It is renamed after being added.
            returnPerformanceCounter = PerformanceList.AddCounter(Name, Description)
            If DupeNames Then
                returnPerformanceCounter.Name &= " -- " & HighestNum
            End If

            ' Returns a running counter, or Nothing when there is no list.
            returnPerformanceCounter.Start()
        End If
        Return returnPerformanceCounter
    End Function

    Public Shared Function p_StopPerformanceCounter(ByVal Name As String, ByVal PerformanceList As ParadigmPerformanceList) As Boolean
        If Not IsNothing(PerformanceList) Then
            For Each PC As ParadigmPerformance In PerformanceList
                ' Every counter with exactly this name is stopped, not just the first.
                If PC.Name = Name Then
                    PC.Stop()
                End If
            Next PC
        End If
        ' Returns True even when the list is Nothing or no name matched.
        Return True
    End Function

    Public Shared Function StopPerformanceCounter(ByVal PerformanceCounter As ParadigmPerformance, ByVal PerformanceList As ParadigmPerformanceList) As Boolean
        If Not IsNothing(PerformanceCounter) Then
            ' Stops by the counter's current name, which includes any " -- n" suffix that
            ' StartPerformanceCounter added.
            Return p_StopPerformanceCounter(PerformanceCounter.Name, PerformanceList)
        End If
        Return False
    End Function

#End Region

    Public Shared Function GetAllWindowObjects(ByVal SourceWindowGroup As AWindowGroup) As AWindow()
        Dim tmpAllWindowObjectList As New List(Of AWindow)()
        ' Flattens each windowset in order. The group and windowsets add no entries of their own.
        For Each Wset1 As AWindowset In SourceWindowGroup.WindowSets
            tmpAllWindowObjectList.AddRange(GetAllWindowObjects(Wset1))
        Next Wset1
        Return tmpAllWindowObjectList.ToArray()
    End Function

    Public Shared Function GetAllWindowObjects(ByVal SourceWindowset As AWindowset) As AWindow()
        Dim tmpAllWindowObjectList As New List(Of AWindow)()
        ' Sub-units come first, then the Windows collection. Each object is followed right away by
        ' all its descendants.
        For Each Win1 As AWindow In SourceWindowset.SubUnits
            tmpAllWindowObjectList.Add(Win1)
            tmpAllWindowObjectList.AddRange(GetAllWindowObjects(Win1))
        Next Win1
        For Each Win1 As AWindow In SourceWindowset.Windows
            tmpAllWindowObjectList.Add(Win1)
            tmpAllWindowObjectList.AddRange(GetAllWindowObjects(Win1))
        Next Win1
        Return tmpAllWindowObjectList.ToArray()
    End Function

    Public Shared Function GetAllWindowObjects(ByVal SourceWindow As AWindow) As AWindow()
        Dim tmpAllWindowObjectList As New List(Of AWindow)()
        ' The source window itself is left out. Only its descendants are returned, in pre-order.
        For Each Win1 As AWindow In SourceWindow.SubUnits
            tmpAllWindowObjectList.Add(Win1)
            tmpAllWindowObjectList.AddRange(GetAllWindowObjects(Win1))
        Next Win1
        Return tmpAllWindowObjectList.ToArray()
    End Function

    Public Shared Function CompressString(ByVal SourceString As String) As String
        ' The length prefix written below counts these UTF-8 bytes, not the characters of the
        ' string.
        Dim StringBytes() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(SourceString)
        Dim CompressionStream As New IO.MemoryStream()
        ' The last argument leaves CompressionStream open when the compressor is disposed. The End
        ' Using flushes the gzip footer before the stream is read back.
        Using Compressor As New IO.Compression.GZipStream(CompressionStream, IO.Compression.CompressionMode.Compress, True)
            Compressor.Write(StringBytes, 0, StringBytes.Length)
        End Using
        CompressionStream.Position = 0
        Dim ResultStream As New IO.MemoryStream()
        ' A VB upper bound of Length gives Length + 1 bytes, so one trailing zero byte follows the
        ' gzip data.
        Dim ReadBytes(CInt(CompressionStream.Length)) As Byte
        CompressionStream.Read(ReadBytes, 0, ReadBytes.Length)
        ' Holds a 4-byte prefix followed by ReadBytes. The upper bound of ReadBytes.Length + 4
        ' adds one more zero byte at the end.
        Dim CompressedBytes(ReadBytes.Length + 4) As Byte
        Buffer.BlockCopy(ReadBytes, 0, CompressedBytes, 4, ReadBytes.Length)
        ' The prefix is the uncompressed byte count in BitConverter's machine byte order. For
        ' "abc" it is 3, which is 03 00 00 00 on a little-endian machine.
        Buffer.BlockCopy(BitConverter.GetBytes(StringBytes.Length), 0, CompressedBytes, 0, 4)
        Return Convert.ToBase64String(CompressedBytes)
    End Function

    Public Shared Function DecompressString(ByVal SourceString As String) As String
        Dim ReadBytes() As Byte = Convert.FromBase64String(SourceString)
        Using DecompressionStream As New MemoryStream()
            ' Reads the length prefix written by CompressString. The rest of the bytes, from
            ' offset 4 on, is the gzip data.
            Dim DataLength As Integer = BitConverter.ToInt32(ReadBytes, 0)
            DecompressionStream.Write(ReadBytes, 4, ReadBytes.Length - 4)

            ' The buffer is sized from the prefix. A prefix of 0 gives an empty buffer and an
            ' empty result.
            Dim TempBuffer As Byte() = New Byte(DataLength - 1) {}

            ' The stream is rewound so the decompressor reads from the start of the gzip data just
            ' written.
            DecompressionStream.Position = 0
            Using Decompressor As New System.IO.Compression.GZipStream(DecompressionStream, IO.Compression.CompressionMode.Decompress)
                ' The text is whatever this single Read placed in the buffer.
                Decompressor.Read(TempBuffer, 0, TempBuffer.Length)
            End Using

            Return System.Text.UTF8Encoding.UTF8.GetString(TempBuffer)
        End Using
    End Function

    Public Shared Function LookupBOMAttribute(ByVal SourceDataAccess As Data.IDataAccess, ByVal GroupID As String, ByVal ParamArray Fields() As String) As Object
        ' The fields are dealt out in turn into three slots. Slots that get no field stay as empty
        ' strings.
        Dim TempBOMList() As String = New String() {"", "", ""}
        Dim QuerySQL As String = ""
        Dim intCounter As Integer = 1
        For intIndex As Integer = 0 To Fields.Length - 1
            ' From the fourth field on, each slot already holds a value, so "||" goes between
            ' values. For a, b, c, d, e the slots become "a||d", "b||e" and "c".
            If intIndex > 2 Then
                TempBOMList(intCounter - 1) &= "||"
            End If
            TempBOMList(intCounter - 1) &= Fields(intIndex)
            ' intCounter cycles 1, 2, 3 and then back to 1, picking the slot for the next field.
            If (intIndex + 1) Mod 3 = 0 Then
                intCounter = 1
            Else
                intCounter += 1
            End If
        Next intIndex
        ' The three joined slots and the group go to the data access layer. Its result is returned
        ' as it is, boxed as Object.
        QuerySQL = SourceDataAccess.LookupAttribute(TempBOMList(0), TempBOMList(1), TempBOMList(2), GroupID)
        Return QuerySQL
    End Function

    Public Shared Function IsWindowADPSynced(ByVal SourceWindow As AWindow) As Boolean
        ' AndAlso stops the cast from running when ADP is Nothing. A non-null ADP of another type
        ' makes CType throw.
        If Not SourceWindow.ADP Is Nothing AndAlso CType(SourceWindow.ADP, AAdvacnedDrawingParametric).SyncingEnabled Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function IsWindowsetADPSynced(ByVal SourceWindowset As AWindowset) As Boolean
        ' Same check as IsWindowADPSynced, for a windowset.
        If Not SourceWindowset.ADP Is Nothing AndAlso CType(SourceWindowset.ADP, AAdvacnedDrawingParametric).SyncingEnabled Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function IsWindowGroupADPSynced(ByVal SourceWindowGroup As AWindowGroup) As Boolean
        ' Same check as IsWindowADPSynced, for a window group.
        If Not SourceWindowGroup.ADP Is Nothing AndAlso CType(SourceWindowGroup.ADP, AAdvacnedDrawingParametric).SyncingEnabled Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function IsMullADPSynced(ByVal SourceMull As Mull) As Boolean
        ' Same check as IsWindowADPSynced, for a mull.
        If Not SourceMull.ADP Is Nothing AndAlso CType(SourceMull.ADP, AAdvacnedDrawingParametric).SyncingEnabled Then
            Return True
        End If
        Return False
    End Function

    Partial Public Class QnAHelpers
        Public Shared Function SyncSizeToCallSize(ByVal window As AWindow, ByVal oSize As Dimension, ByVal oCallSize As Dimension) As Boolean
            ' Returns False with nothing changed when the call size already points at an answer
            ' equal to the size. The comparison is exact, so 35.5 matches only 35.5.
            If oCallSize.CurrentAnswer IsNot Nothing AndAlso oCallSize.CurrentAnswer.FloatValue = oSize.Value Then
                Return False
            End If

            Dim sizeFound As Boolean = False

            'Try to find the Answer value and sync CallSize to it
            For Each oAnswer As Answer In oCallSize.Answers
                ' Hidden answers are skipped, and the first visible answer with an equal value
                ' wins.
                If oAnswer.Visible Then
                    If oAnswer.FloatValue = oSize.Value Then
                        'Set the current answer to the answer value found
                        oCallSize.CurrentAnswer = oAnswer
                        sizeFound = True
                        Exit For
                    End If
                End If
            Next

            If sizeFound = False Then
                'If we are at this line, then the opening is custom sized
                If oCallSize.Value >= 0 Then
                    oCallSize.CurrentAnswer = oCallSize.Answers("Custom")
                    If oCallSize.CurrentAnswer Is Nothing Then
                        ' When there is no answer named "Custom", the value is set to -99, and the
                        ' function still returns True.
                        oCallSize.Value = -99
                    End If
                    sizeFound = True
                End If
            End If
            Return sizeFound
        End Function

#Region "Copy QnA"

        Public Shared Function CopyQuestionAnswer(ByVal FromWindow As AWindow, ByVal ToWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Object
            Dim tmpSuccess As Boolean = False
            Dim FromQ As Question = Nothing
            ' A missing or empty group name searches every group with FindQuestion. Otherwise only
            ' the named group is searched, and a missing group gives no question.
            If QuestionGroupName Is Nothing OrElse QuestionGroupName.Length = 0 Then
                FromQ = FromWindow.QuestionGroups.FindQuestion(QuestionName)
            Else
                Dim FromQG As QuestionGroup = FromWindow.QuestionGroups(QuestionGroupName)
                If (FromQG IsNot Nothing) Then
                    FromQ = FromQG.Questions(QuestionName)
                End If
            End If

            If (FromQ IsNot Nothing) Then
                Dim ToQ As Question = Nothing
                ' The target is looked up the same way, so both windows must hold the question in
                ' the same group, or anywhere when no group is named.
                If QuestionGroupName Is Nothing OrElse QuestionGroupName.Length = 0 Then
                    ToQ = ToWindow.QuestionGroups.FindQuestion(QuestionName)
                Else
                    Dim ToQG As QuestionGroup = ToWindow.QuestionGroups(QuestionGroupName)
                    If (ToQG IsNot Nothing) Then
                        ToQ = ToQG.Questions(QuestionName)
                    End If
                End If

                If (ToQ IsNot Nothing) Then
                    ' The target's question type decides which current value is read from the
                    ' source. The source's own type is not checked.
                    Select Case ToQ.QuestionType
                        Case QuestionTypes.Numeric
                            ToQ.CurrentFloatValue = FromQ.CurrentFloatValue
                            tmpSuccess = True
                        Case QuestionTypes.String
                            ToQ.CurrentStringValue = FromQ.CurrentStringValue
                            tmpSuccess = True
                        Case QuestionTypes.MultipleSelection, QuestionTypes.SingleSelection
                            If (FromQ.CurrentAnswer IsNot Nothing) Then
                                ' Success is set before SetCurrentAnswer. The result therefore
                                ' shows that the source had an answer, not that the target took
                                ' it.
                                tmpSuccess = True
                                ToQ.SetCurrentAnswer(FromQ.CurrentAnswer.BackendName)
                            End If
                    End Select
                End If
            End If

            ' Returns a boxed Boolean. It is False when either question is missing, when a
            ' selection source has no answer, or when the target has any other question type.
            Return tmpSuccess
        End Function

#End Region

    End Class

End Class
