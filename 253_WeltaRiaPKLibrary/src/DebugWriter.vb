' Appends readable diagnostic entries to one fixed log file on disk. Every public method formats
' its input into a header and a tab-indented body, then passes them to WriteLog. WriteLog opens
' the file in append mode, stamps the entry with the local time and can attach a call-stack trace
' from GetStackTrace. IndentTextBlock and the nl separator keep body lines one tab in from the
' header, and GenerateFullExceptionMessage walks an exception's inner chain recursively. Overloads
' that take a StringBuilder or a MethodInfo only turn it into a string or into the method's Name
' and forward to the string version, and no state is kept between calls apart from the file
' itself.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.IO
Imports System.Reflection


Public Class DebugWriter

#Region " *** Declarations *** "

    ''' <summary>
    ''' Every entry from every caller is appended to this one absolute path. StreamWriter creates
    ''' the file if it is missing, and nothing here trims or rotates it.
    ''' </summary>
    Private Const sPath As String = "C:\ParadigmPlusDebug.log"
    ''' <summary>
    ''' Used between fields in place of a bare line break, so each line after the first starts one
    ''' tab in. Bodies that also begin with vbTab therefore have all their lines at one tab.
    ''' </summary>
    Private Const nl As String = vbCrLf & vbTab

#End Region

#Region " *** Methods (Private) *** "

    ''' <summary>
    ''' Builds a trace of the current call, split into one entry per frame. With Everything
    ''' False, only frames containing "ZALDETIA.Paradigm" are kept, ignoring case.
    ''' </summary>
    Private Shared Function GetStackTrace(Optional ByVal Everything As Boolean = False) As String

        ' Never reassigned, so when Everything is True the comparison in the Else branch always
        ' holds and every piece of the trace is kept.
        Dim booEverything As Boolean = True

        Dim iCounter As Integer

        ' A place to store the stack trace...
        Dim oCurrentStackTrace As StackTrace

        ' Retrieve the run time stack trace...
        oCurrentStackTrace = New StackTrace()

        ' Now convert this into a string...
        Dim sbStackTrace As New System.Text.StringBuilder

        ' The output is a line holding a space, a banner line, then one trimmed frame per line and
        ' a closing space. WriteLog adds the final line break.
        With sbStackTrace
            .AppendLine(" ")
            .AppendLine("*** STACK TRACE ***")

            Dim aStackTrace() As String
            Dim sStackTrace As String

            ' The trace is taken inside this method. This class lives in WeltaRia,
            ' so its own GetStackTrace and WriteLog frames pass the filter and lead the
            ' output.
            sStackTrace = oCurrentStackTrace.ToString


            ' StackTrace.ToString writes each frame as an indented "at " followed by the method.
            ' Splitting on "at " therefore gives one piece per frame, plus a leading piece that
            ' holds only the indentation before the first marker. Each piece still ends with the
            ' line break and spaces that came before the next marker.
            aStackTrace = Split(sStackTrace, "at ")

            If aStackTrace.Length > 0 Then

                For iCounter = 0 To aStackTrace.Length - 1

                    ' With the default False, a piece is kept only if it contains the filter text
                    ' in any letter case. The leading indentation piece never matches, so no empty
                    ' line is produced.
                    If Not Everything Then

                        ' Only include ZALDETIA.Paradigm calls...
                        If InStr(aStackTrace(iCounter), "ZALDETIA.Paradigm", CompareMethod.Text) > 0 Then
                            ' Trim drops the line break and indentation carried over from the
                            ' split, and vbCrLf then puts each kept frame on its own line.
                            .Append(aStackTrace(iCounter).Trim & vbCrLf)
                        End If

                    Else
                        If Everything = booEverything Then
                            ' In this branch the leading indentation piece also passes, so the
                            ' frame list starts with an empty line.
                            .Append(aStackTrace(iCounter).Trim & vbCrLf)
                        End If
                    End If
                Next
            End If

            .Append(" ")
        End With

        Return sbStackTrace.ToString

    End Function


    ''' <summary>
    ''' Writes one entry: the time, " - " and the header on one line, then the body, then the trace
    ''' if asked for. The Using block closes and flushes the file after each entry, so nothing stays
    ''' buffered between calls. A file that cannot be opened, for example because it is locked or
    ''' access is denied, raises an exception to the caller.
    ''' </summary>
    Private Shared Sub WriteLog(ByVal Header As String, ByVal Body As String, Optional ByVal IncludeStackTrace As Boolean = False)

        Dim sTime As String

        ' DateTime.Now is local time, and ToString without a format follows the current culture,
        ' so the timestamp layout depends on the machine's regional settings.
        sTime = DateTime.Now.ToString()

        Using writer As New StreamWriter(sPath, True)
            writer.Write(sTime)
            writer.Write(" - ")
            writer.WriteLine(Header)
            writer.WriteLine(Body)
            If IncludeStackTrace Then
                ' Logged traces are always filtered to ZALDETIA.Paradigm frames. The full trace
                ' is never written from here.
                writer.WriteLine(GetStackTrace(False))
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Puts IndentCount tabs in front of every CRLF-separated line and joins the lines again with
    ''' CRLF, with none after the last line. For example "a" &amp; vbCrLf &amp; "b" with IndentCount
    ''' 1 gives vbTab &amp; "a" &amp; vbCrLf &amp; vbTab &amp; "b". A count of zero or less adds no
    ''' tabs, an empty string gives just the tabs, and lines split only by LF stay one line with a
    ''' single indent.
    ''' </summary>
    Private Shared Function IndentTextBlock(ByVal SourceText As String, ByVal IndentCount As Integer) As String

        Dim iLineCounter As Integer
        Dim sResult As String = ""

        iLineCounter = 0

        Dim aLines() As String = Split(SourceText, vbCrLf)
        Dim sIndentedLine As String
        Dim iIndentCounter As Integer

        For Each sLine As String In aLines
            iLineCounter += 1

            sIndentedLine = ""
            For iIndentCounter = 1 To IndentCount
                sIndentedLine &= vbTab
            Next

            sIndentedLine &= sLine
            sResult &= sIndentedLine

            ' Comparing the counter with the array length is how the last line is found, so the
            ' result never ends in CRLF. A trailing CRLF in the source therefore comes back as a
            ' final line holding only the indent.
            If iLineCounter <> aLines.Length Then
                sResult &= vbCrLf
            End If
        Next

        Return sResult

    End Function

    ''' <summary>
    ''' Builds an exception's message and stack trace, then recurses into InnerException. Each inner
    ''' level is labelled "Inner Exception:" and sits one tab deeper than its parent, because
    ''' IndentTextBlock indents the whole recursive result. An outer exception with two nested
    ''' inners writes the first inner at one tab and the second at two. A StackTrace of Nothing, as
    ''' on an exception that was never thrown, joins in as an empty string.
    ''' </summary>
    Private Shared Function GenerateFullExceptionMessage(ByVal SourceException As Exception, ByVal IsInnerException As Boolean) As String

        Dim sMessage As String = ""

        If IsInnerException Then
            sMessage &= "Inner Exception:"
            sMessage &= vbCrLf
        End If

        sMessage = sMessage & SourceException.Message & vbCrLf & SourceException.StackTrace

        If Not IsNothing(SourceException.InnerException) Then
            sMessage &= vbCrLf & IndentTextBlock(GenerateFullExceptionMessage(SourceException.InnerException, True), 1)
        End If

        Return sMessage

    End Function

#End Region

#Region " *** Methods (Public) *** "

#Region " - General system logging - "

    ''' <summary>
    ''' The body is indented one tab and the header is written unchanged, with no severity prefix.
    ''' All the other WriteGeneralLog overloads end up here.
    ''' </summary>
    Public Shared Sub WriteGeneralLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        'Call writelog
        WriteLog(Header, IndentTextBlock(Body, 1), StackTrace)
    End Sub

    Public Shared Sub WriteGeneralLog(ByVal Header As String, ByVal Body As StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteGeneralLog(Header, Body.ToString, StackTrace)
    End Sub

    ''' <summary>
    ''' Only the method's Name is used, so overloads that share a name log the same header.
    ''' </summary>
    Public Shared Sub WriteGeneralLog(ByVal CurrentMethod As MethodInfo, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteGeneralLog(CurrentMethod.Name, Body, StackTrace)
    End Sub

    Public Shared Sub WriteGeneralLog(ByVal CurrentMethod As MethodInfo, ByVal Body As StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteGeneralLog(CurrentMethod.Name, Body.ToString, StackTrace)
    End Sub


#End Region

#Region " - Warning logging - "


    ''' <summary>
    ''' Same as the general log apart from the "*** WARNING *** - " prefix on the header line.
    ''' </summary>
    Public Shared Sub WriteWarningLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteLog("*** WARNING *** - " & Header, IndentTextBlock(Body, 1), StackTrace)
    End Sub

    Public Shared Sub WriteWarningLog(ByVal Header As String, ByVal Body As StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteWarningLog(Header, Body.ToString, StackTrace)
    End Sub

#End Region

#Region " - Error logging - "


    ''' <summary>
    ''' Same as the general log apart from the "*** ERROR *** - " prefix on the header line.
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteLog("*** ERROR *** - " & Header, IndentTextBlock(Body, 1), StackTrace)
    End Sub

    ''' <summary>
    ''' This body does not go through IndentTextBlock at the top level. The outer message and stack
    ''' trace start at column zero and only inner exceptions are indented. The header names the
    ''' method passed in, which need not be the one that threw.
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal CurrentMethod As MethodInfo, ByVal SourceExecption As Exception, Optional ByVal StackTrace As Boolean = False)
        WriteLog("*** EXECEPTION ERROR *** -> " & CurrentMethod.Name, GenerateFullExceptionMessage(SourceExecption, False), StackTrace)
    End Sub

    Public Shared Sub WriteErrorLog(ByVal Header As String, ByVal Body As StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteErrorLog(Header, Body.ToString, StackTrace)
    End Sub

#End Region


#Region " - Specific Object logging - "

    ''' <summary>
    ''' Logs a windowset's identity, layout settings and start position, each dimension with a value
    ''' above zero, and the visible layout questions. Body lines sit at one tab, and dimension and
    ''' question lines at two, because each of those adds vbTab after the nl separator.
    ''' </summary>
    Public Shared Sub WriteWindowsetInfo(ByVal windowset As AWindowset, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As StringBuilder
        Dim sHeader As String = windowset.DisplayName & " - Windowset Information"

        sbInfo = New StringBuilder()
        sbInfo.Append(vbTab & "Display Name: " & windowset.DisplayName)
        sbInfo.Append(nl & "Name: " & windowset.Name)
        sbInfo.Append(nl & "WSID: " & windowset.WSID.ToString)
        sbInfo.Append(nl & "Shape: " & windowset.Shape.ToString)
        sbInfo.Append(nl & "Facing: " & windowset.Facing.ToString)
        sbInfo.Append(nl & "Always Mirror Mulls: " & windowset.AlwaysMirrorMulls.ToString)
        sbInfo.Append(nl & "Grow Size: " & windowset.GrowSize.ToString)
        sbInfo.Append(nl & "Dimensions:")
        sbInfo.Append(nl & vbTab & "Start X: " & windowset.StartX.ToString)
        sbInfo.Append(nl & vbTab & "Start Y: " & windowset.StartY.ToString)

        Dim oDimension As Dimension
        Dim oQuestion As Question

        ' A Nothing or empty collection is skipped, leaving only the fixed fields above.
        If windowset.Dimensions IsNot Nothing AndAlso windowset.Dimensions.Count > 0 Then
            For Each oDimension In windowset.Dimensions
                ' Dimensions whose Value is zero or negative are left out of the log.
                If oDimension.Value > 0 Then
                    sbInfo.Append(nl & vbTab & oDimension.DisplayName & ": " & oDimension.Value.ToString)
                End If
            Next
        End If

        ' The heading is written whenever there is at least one question, even if none of them is
        ' visible.
        If windowset.LayoutQuestions IsNot Nothing AndAlso windowset.LayoutQuestions.Count > 0 Then
            sbInfo.Append(nl & "Layout Questions:")
            For Each oQuestion In windowset.LayoutQuestions
                If oQuestion.Visible Then
                    ' Dimension and FreeNumeric questions are logged by their float value, and
                    ' every other type by its string value.
                    Select Case oQuestion.QuestionType
                        Case QuestionTypes.Dimension, QuestionTypes.FreeNumeric
                            sbInfo.Append(nl & vbTab & oQuestion.DisplayName & ": " & oQuestion.CurrentFloatValue.ToString)
                        Case Else
                            sbInfo.Append(nl & vbTab & oQuestion.DisplayName & ": " & oQuestion.CurrentStringValue)
                    End Select
                End If
            Next
        End If

        WriteLog(sHeader, sbInfo.ToString, StackTrace)

    End Sub

    ''' <summary>
    ''' Logs a window's identity and its dimensions with a value above zero, in the same layout as
    ''' WriteWindowsetInfo but without layout questions. The line labelled Shape shows WindowType.
    ''' </summary>
    Public Shared Sub WriteWindowInfo(ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As StringBuilder
        Dim sHeader As String = window.ShortDescription & " - Window Information"

        sbInfo = New StringBuilder()
        sbInfo.Append(vbTab & "Short Description: " & window.ShortDescription)
        sbInfo.Append(nl & "Sub Unit Type: " & window.SubUnitType.ToString)
        sbInfo.Append(nl & "WID: " & window.WID.ToString)
        sbInfo.Append(nl & "Shape: " & window.WindowType.ToString)
        sbInfo.Append(nl & "Facing: " & window.Facing.ToString)
        sbInfo.Append(nl & "Wrap ID: " & window.WrapID.ToString)
        sbInfo.Append(nl & "Dimensions:")
        sbInfo.Append(nl & vbTab & "Start X: " & window.StartX.ToString)
        sbInfo.Append(nl & vbTab & "Start Y: " & window.StartY.ToString)

        Dim oDimension As Dimension

        If window.Dimensions IsNot Nothing AndAlso window.Dimensions.Count > 0 Then
            For Each oDimension In window.Dimensions
                If oDimension.Value > 0 Then
                    sbInfo.Append(nl & vbTab & oDimension.DisplayName & ": " & oDimension.Value.ToString)
                End If
            Next
        End If

        WriteLog(sHeader, sbInfo.ToString, StackTrace)

    End Sub

    ''' <summary>
    ''' Logs one numbered block per glass entry on the window. Nothing is written when the window is
    ''' Nothing or has no glass.
    ''' </summary>
    Public Shared Sub WriteGlassInfo(ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim oGlass As Glass
        Dim sbInfo As StringBuilder
        ' The null test stops a missing window from failing here. In that case the guard below
        ' skips the write anyway.
        Dim sHeader As String = If(window Is Nothing, "", window.ShortDescription & " - Glass Information")

        sbInfo = New StringBuilder()

        Dim iGlassCounter As Integer

        If Not IsNothing(window) AndAlso Not IsNothing(window.glass) AndAlso window.glass.Count > 0 Then

            iGlassCounter = 1

            For Each oGlass In window.glass
                ' A CRLF separates blocks, so a block such as "Glass #2" starts on a new line at
                ' column zero. Its field lines, joined by nl, sit one tab in.
                If sbInfo.Length > 0 Then
                    sbInfo.Append(vbCrLf)
                End If

                sbInfo.Append("Glass #" & iGlassCounter.ToString & nl)
                sbInfo.Append("Glass Shape: " & oGlass.GlassShape.ToString & nl)
                sbInfo.Append("Glass Width: " & oGlass.Width.ToString & nl)
                sbInfo.Append("Glass Height: " & oGlass.Height.ToString & nl)
                sbInfo.Append("Glass Start X: " & oGlass.StartX.ToString & nl)
                sbInfo.Append("Glass Start Y: " & oGlass.StartY.ToString & nl)
                sbInfo.Append("Glass DO Width: " & oGlass.DOWidth.ToString & nl)
                sbInfo.Append("Glass DO Height: " & oGlass.DOHeight.ToString & nl)
                sbInfo.Append("Glass DO Start X: " & oGlass.DOStartX.ToString & nl)
                ' The last field has no nl after it, so blocks do not end with a stray line
                ' holding only a tab.
                sbInfo.Append("Glass DO Start Y: " & oGlass.DOStartY.ToString)

                iGlassCounter += 1
            Next

            WriteLog(sHeader, sbInfo.ToString, StackTrace)

        End If

    End Sub

    ''' <summary>
    ''' Logs the new and old state of a windowset dimension, each of which may be Nothing, and adds
    ''' the windowset's display name to the header. Nothing is written without a windowset. If both
    ''' dimensions are Nothing, an entry with an empty body is still written.
    ''' </summary>
    Public Shared Sub WriteWindowSetDimensionChange(ByVal Header As String, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As New StringBuilder()

        If windowset Is Nothing Then Exit Sub

        If NewDimension IsNot Nothing Then
            sbInfo.Append(vbTab & "- New Dimension - ")
            sbInfo.Append(nl & vbTab & "Backend Name: " & NewDimension.BackendName)
            sbInfo.Append(nl & vbTab & "Type: " & NewDimension.QuestionType.ToString)
            sbInfo.Append(nl & vbTab & "Dispaly Name: " & NewDimension.DisplayName)
            sbInfo.Append(nl & vbTab & "Value: " & NewDimension.Value.ToString)
            sbInfo.Append(nl & vbTab & "Visible: " & NewDimension.Visible.ToString)

            If NewDimension.CurrentAnswer IsNot Nothing Then
                sbInfo.Append(nl & vbTab & "<<<- Current Answer Details ->>>")
                sbInfo.Append(nl & vbTab & vbTab & "Backend Name: " & NewDimension.CurrentAnswer.BackendName)
                sbInfo.Append(nl & vbTab & vbTab & "Display Name: " & NewDimension.CurrentAnswer.DisplayName)
                sbInfo.Append(nl & vbTab & vbTab & "String Value: " & NewDimension.CurrentAnswer.StringValue)
                sbInfo.Append(nl & vbTab & vbTab & "Visible: " & NewDimension.CurrentAnswer.Visible.ToString)
            End If
        End If

        If OldDimension IsNot Nothing Then
            ' This block starts with nl, so when there is no new dimension the body opens with a
            ' line break.
            sbInfo.Append(nl & "- Old Dimension - ")
            sbInfo.Append(nl & vbTab & "Backend Name: " & OldDimension.BackendName)
            sbInfo.Append(nl & vbTab & "Type: " & OldDimension.QuestionType.ToString)
            sbInfo.Append(nl & vbTab & "Dispaly Name: " & OldDimension.DisplayName)
            sbInfo.Append(nl & vbTab & "Value: " & OldDimension.Value.ToString)
            sbInfo.Append(nl & vbTab & "Visible: " & OldDimension.Visible.ToString)

            If OldDimension.CurrentAnswer IsNot Nothing Then
                sbInfo.Append(nl & vbTab & "<<<- Current Answer Details ->>>")
                sbInfo.Append(nl & vbTab & vbTab & "Backend Name: " & OldDimension.CurrentAnswer.BackendName)
                sbInfo.Append(nl & vbTab & vbTab & "Display Name: " & OldDimension.CurrentAnswer.DisplayName)
                sbInfo.Append(nl & vbTab & vbTab & "String Value: " & OldDimension.CurrentAnswer.StringValue)
                sbInfo.Append(nl & vbTab & vbTab & "Visible: " & OldDimension.CurrentAnswer.Visible.ToString)
            End If
        End If

        WriteLog(Header & " - " & windowset.DisplayName, sbInfo.ToString, StackTrace)

    End Sub

    Public Shared Sub WriteWindowSetDimensionChange(ByVal CurrentMethod As MethodInfo, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset, Optional ByVal StackTrace As Boolean = False)
        WriteWindowSetDimensionChange(CurrentMethod.Name, NewDimension, OldDimension, windowset, StackTrace)
    End Sub

    ''' <summary>
    ''' Logs the new and old state of a window question. A new question and a window are both
    ''' required or nothing is written, while the old question may be Nothing. Both the string and
    ''' the float value are logged whatever the question type.
    ''' </summary>
    Public Shared Sub WriteWindowQuestionChange(ByVal Header As String, ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As New StringBuilder()

        If NewQuestion Is Nothing Then Exit Sub
        If window Is Nothing Then Exit Sub

        ' Always true after the guard above, so the new-question block is always written.
        If NewQuestion IsNot Nothing Then
            sbInfo.Append(vbTab & "- New Question -")
            sbInfo.Append(nl & vbTab & "Backend Name: " & NewQuestion.BackendName)
            sbInfo.Append(nl & vbTab & "Type: " & NewQuestion.QuestionType.ToString)
            sbInfo.Append(nl & vbTab & "Dispaly Name: " & NewQuestion.DisplayName)
            sbInfo.Append(nl & vbTab & "Current String Vale: " & NewQuestion.CurrentStringValue)
            sbInfo.Append(nl & vbTab & "Current Float Value: " & NewQuestion.CurrentFloatValue.ToString)
            sbInfo.Append(nl & vbTab & "Visible: " & NewQuestion.Visible.ToString)

            If NewQuestion.CurrentAnswer IsNot Nothing Then
                sbInfo.Append(nl & vbTab & "<<<- Current Answer Details ->>>")
                sbInfo.Append(nl & vbTab & vbTab & "Backend Name: " & NewQuestion.CurrentAnswer.BackendName)
                sbInfo.Append(nl & vbTab & vbTab & "Display Name: " & NewQuestion.CurrentAnswer.DisplayName)
                sbInfo.Append(nl & vbTab & vbTab & "String Value: " & NewQuestion.CurrentAnswer.StringValue)
                sbInfo.Append(nl & vbTab & vbTab & "Visible: " & NewQuestion.CurrentAnswer.Visible.ToString)
            End If
        End If

        If OldQuestion IsNot Nothing Then
            sbInfo.Append(nl & "- Old Question -")
            sbInfo.Append(nl & vbTab & "Backend Name: " & OldQuestion.BackendName)
            sbInfo.Append(nl & vbTab & "Type: " & OldQuestion.QuestionType.ToString)
            sbInfo.Append(nl & vbTab & "Dispaly Name: " & OldQuestion.DisplayName)
            sbInfo.Append(nl & vbTab & "Current String Vale: " & OldQuestion.CurrentStringValue)
            sbInfo.Append(nl & vbTab & "Current Float Value: " & OldQuestion.CurrentFloatValue.ToString)
            sbInfo.Append(nl & vbTab & "Visible: " & OldQuestion.Visible.ToString)

            If OldQuestion.CurrentAnswer IsNot Nothing Then
                sbInfo.Append(nl & vbTab & "<<<- Current Answer Details ->>>")
                sbInfo.Append(nl & vbTab & vbTab & "Backend Name: " & OldQuestion.CurrentAnswer.BackendName)
                sbInfo.Append(nl & vbTab & vbTab & "Display Name: " & OldQuestion.CurrentAnswer.DisplayName)
                sbInfo.Append(nl & vbTab & vbTab & "String Value: " & OldQuestion.CurrentAnswer.StringValue)
                sbInfo.Append(nl & vbTab & vbTab & "Visible: " & OldQuestion.CurrentAnswer.Visible.ToString)
            End If
        End If

        ' The window's ShortDescription is added to the header so entries for different windows
        ' can be told apart.
        WriteLog(Header & " - " & window.ShortDescription, sbInfo.ToString, StackTrace)

    End Sub

    Public Shared Sub WriteWindowQuestionChange(ByVal CurrentMethod As MethodInfo, ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteWindowQuestionChange(CurrentMethod.Name, NewQuestion, OldQuestion, window, StackTrace)
    End Sub

    ''' <summary>
    ''' Same layout as WriteWindowSetDimensionChange but tied to a window: its ShortDescription is
    ''' added to the header, and only a missing window stops the write.
    ''' </summary>
    Public Shared Sub WriteWindowDimensionChange(ByVal Header As String, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As New StringBuilder()

        If window Is Nothing Then Exit Sub

        If NewDimension IsNot Nothing Then
            sbInfo.Append(vbTab & "- New Dimension -")
            sbInfo.Append(nl & vbTab & "Backend Name: " & NewDimension.BackendName)
            sbInfo.Append(nl & vbTab & "Type: " & NewDimension.QuestionType.ToString)
            sbInfo.Append(nl & vbTab & "Dispaly Name: " & NewDimension.DisplayName)
            sbInfo.Append(nl & vbTab & "Value: " & NewDimension.Value.ToString)
            sbInfo.Append(nl & vbTab & "Visible: " & NewDimension.Visible.ToString)

            If NewDimension.CurrentAnswer IsNot Nothing Then
                sbInfo.Append(nl & vbTab & "<<<- Current Answer Details ->>>")
                sbInfo.Append(nl & vbTab & vbTab & "Backend Name: " & NewDimension.CurrentAnswer.BackendName)
                sbInfo.Append(nl & vbTab & vbTab & "Display Name: " & NewDimension.CurrentAnswer.DisplayName)
                sbInfo.Append(nl & vbTab & vbTab & "String Value: " & NewDimension.CurrentAnswer.StringValue)
                sbInfo.Append(nl & vbTab & vbTab & "Visible: " & NewDimension.CurrentAnswer.Visible.ToString)
            End If
        End If

        If OldDimension IsNot Nothing Then
            sbInfo.Append(nl & "- Old Dimension -")
            sbInfo.Append(nl & vbTab & "Backend Name: " & OldDimension.BackendName)
            sbInfo.Append(nl & vbTab & "Type: " & OldDimension.QuestionType.ToString)
            sbInfo.Append(nl & vbTab & "Dispaly Name: " & OldDimension.DisplayName)
            sbInfo.Append(nl & vbTab & "Value: " & OldDimension.Value.ToString)
            sbInfo.Append(nl & vbTab & "Visible: " & OldDimension.Visible.ToString)

            If OldDimension.CurrentAnswer IsNot Nothing Then
                sbInfo.Append(nl & vbTab & "<<<- Current Answer Details ->>>")
                sbInfo.Append(nl & vbTab & vbTab & "Backend Name: " & OldDimension.CurrentAnswer.BackendName)
                sbInfo.Append(nl & vbTab & vbTab & "Display Name: " & OldDimension.CurrentAnswer.DisplayName)
                sbInfo.Append(nl & vbTab & vbTab & "String Value: " & OldDimension.CurrentAnswer.StringValue)
                sbInfo.Append(nl & vbTab & vbTab & "Visible: " & OldDimension.CurrentAnswer.Visible.ToString)
            End If
        End If

        WriteLog(Header & " - " & window.ShortDescription, sbInfo.ToString, StackTrace)

    End Sub

    Public Shared Sub WriteWindowDimensionChange(ByVal CurrentMethod As MethodInfo, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteWindowDimensionChange(CurrentMethod.Name, NewDimension, OldDimension, window, StackTrace)
    End Sub

    ''' <summary>
    ''' Logs each size string on its own line, one tab in: the first entry gets vbTab in front and
    ''' the rest get nl. For {"A", "B"} the body is vbTab &amp; "A" &amp; vbCrLf &amp; vbTab &amp;
    ''' "B". A missing array or window writes nothing.
    ''' </summary>
    Public Shared Sub WriteFilterStandardSize(ByVal Header As String, ByVal SizeList() As String, ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As New StringBuilder()

        If SizeList Is Nothing Then Exit Sub
        If window Is Nothing Then Exit Sub

        If SizeList IsNot Nothing AndAlso SizeList.Length > 0 Then
            For iCounter As Integer = 0 To UBound(SizeList)
                If iCounter <> 0 Then
                    sbInfo.Append(nl)
                Else
                    sbInfo.Append(vbTab)
                End If

                sbInfo.Append(SizeList(iCounter))
            Next
        End If

        ' Only an empty array leaves the builder empty. Even a single empty string adds the
        ' leading tab, so that entry is still written.
        If sbInfo.Length > 0 Then
            WriteLog(Header & " - " & window.ShortDescription, sbInfo.ToString, StackTrace)
        End If

    End Sub

    Public Shared Sub WriteFilterStandardSize(ByVal CurrentMethod As MethodInfo, ByVal SizeList() As String, ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteFilterStandardSize(CurrentMethod.Name, SizeList, window, StackTrace)
    End Sub

    ''' <summary>
    ''' List version of the array overload, with the same formatting and the same rules for skipping
    ''' the write.
    ''' </summary>
    Public Shared Sub WriteFilterStandardSize(ByVal Header As String, ByVal SizeList As List(Of String), ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim sbInfo As New StringBuilder()

        If SizeList Is Nothing Then Exit Sub
        If window Is Nothing Then Exit Sub

        If SizeList IsNot Nothing AndAlso SizeList.Count > 0 Then
            For iCounter As Integer = 0 To SizeList.Count - 1
                If iCounter <> 0 Then
                    sbInfo.Append(nl)
                Else
                    sbInfo.Append(vbTab)
                End If

                sbInfo.Append(SizeList(iCounter))
            Next
        End If

        If sbInfo.Length > 0 Then
            WriteLog(Header & " - " & window.ShortDescription, sbInfo.ToString, StackTrace)
        End If

    End Sub

    ''' <summary>
    ''' Forwards with the method's Name as the header.
    ''' </summary>
    Public Shared Sub WriteFilterStandardSize(ByVal CurrentMethod As MethodInfo, ByVal SizeList As List(Of String), ByVal window As AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteFilterStandardSize(CurrentMethod.Name, SizeList, window, StackTrace)
    End Sub

#End Region


#End Region

End Class
