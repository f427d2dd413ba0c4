' Writes diagnostic entries to a fixed log file: plain messages, exceptions, snapshots of window
' sets, windows and glass, dimension or question changes, and size lists, each as a timestamped
' header plus a tab-indented body. Every public method funnels into WriteLog, which appends to the
' file only when it already exists, so creating the file switches logging on and deleting it
' switches logging off. Plain-text bodies are indented through IndentTextBlock, while object
' snapshots build their own indentation with the shared tab and nl fields. Overloads taking a
' MethodInfo or StringBuilder only convert it to a header string or to text and delegate to the
' string form. All members are Shared, so the single writer field is reused by every call.
Option Explicit On
Option Strict On

Public Class DebugWriter
    ''' <summary>
    ''' Shared by every call; WriteLog assigns a fresh writer to it for each entry and closes it
    ''' before returning, so no file stays open between entries.
    ''' </summary>
    Private Shared oWriter As System.IO.StreamWriter
    ''' <summary>
    ''' Target log file; WriteLog never creates it, so entries appear only after a file exists at
    ''' this path.
    ''' </summary>
    Private Shared sPath As String = "C:\ParadigmPlusDebug.log"
    Private Shared tab As String = vbTab
    ''' <summary>
    ''' A line break followed by one tab, so each following line of a snapshot body starts indented
    ''' the same way IndentTextBlock indents plain bodies.
    ''' </summary>
    Private Shared nl As String = vbCrLf + vbTab

#Region " Support Methods "

    ''' <summary>
    ''' Builds a text block from the current call stack, captured here, so the raw trace also
    ''' contains the frames of this method and WriteLog. The trace text is split on "at ", giving
    ''' roughly one piece per frame. With Everything False, only pieces containing
    ''' "ZALDETIA.Paradigm" (ignoring case) are kept; with True, every piece is kept. The block
    ''' opens with a blank line and a heading and ends with a single space.
    ''' </summary>
    Private Shared Function GetStackTrace(Optional ByVal Everything As Boolean = False) As String
        ' Fixed at True, so the ElseIf branch below is taken exactly when Everything is True.
        Dim DEBUG As Boolean = True
        Dim i As Integer

        Dim StackInfo As New System.Diagnostics.StackTrace()
        Dim StackData As New System.Text.StringBuilder()

        StackData.Append(" " + vbCrLf)
        StackData.Append("*** STACK TRACE ***" + vbCrLf)

        Dim CallingStack() As String

        Dim FullStackInfo As String = StackInfo.ToString()
        ' The text before the first "at " becomes element 0 and holds only leading whitespace. The
        ' filter drops it, or it is appended as an empty line when Everything is True.
        CallingStack = Split(FullStackInfo, "at ")
        If CallingStack.Length > 0 Then
            For i = 0 To CallingStack.Length - 1
                If Not Everything Then
                    ' InStr returns a 1-based position or 0, so a result above 0 means the text
                    ' occurs anywhere in the piece, in any letter case.
                    If InStr(CallingStack(i), "ZALDETIA.Paradigm", CompareMethod.Text) > 0 Then
                        ' Trim removes the line break and padding spaces left at the end of each
                        ' piece before a single CRLF is added back.
                        StackData.Append(CallingStack(i).Trim() + vbCrLf)
                    End If
                ElseIf Everything = DEBUG Then
                    StackData.Append(CallingStack(i).Trim() + vbCrLf)
                End If
            Next
        End If

        StackData.Append(" ")

        Return StackData.ToString()

    End Function

    ''' <summary>
    ''' Appends one entry: a line with the current local date-time, " - " and the header, then the
    ''' body, then optionally the filtered stack trace. The date comes from Date.Now.ToString, so
    ''' its format follows the current culture.
    ''' </summary>
    Private Shared Sub WriteLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)

        Dim CallingDateTime As String = Date.Now.ToString()

        ' This existence check is the on/off switch: when the file is missing, the entry is
        ' silently dropped and no file is created.
        If System.IO.File.Exists(sPath) Then
            ' True opens the file in append mode, so earlier entries are kept and each entry lands
            ' after the previous one.
            oWriter = New System.IO.StreamWriter(sPath, True)

            oWriter.WriteLine(CallingDateTime + " - " + Header)
            oWriter.WriteLine(Body)
            If StackTrace Then
                ' Always requests the filtered trace; the full-trace mode of GetStackTrace is not
                ' reached from this method.
                oWriter.WriteLine(GetStackTrace(False))
            End If
            ' Closing after every entry flushes the text to disk, so each entry is complete in the
            ' file before the call returns.
            oWriter.Close()
        End If

    End Sub

    ''' <summary>
    ''' Prefixes every CRLF-separated line of SourceText with IndentCount tabs and rejoins the lines
    ''' with CRLF, with no trailing break. For example, "A" + vbCrLf + "B" with IndentCount 2 gives
    ''' two tabs, A, CRLF, two tabs, B. An empty string still counts as one line, so the result is
    ''' just the tabs. An IndentCount of 0 or less adds nothing. Lines separated by a bare LF are
    ''' not split and get only one prefix.
    ''' </summary>
    Private Shared Function IndentTextBlock(ByVal SourceText As String, ByVal IndentCount As Integer) As String
        Dim IndentedTestBlock As String = ""

        Dim ParsedText() As String
        Dim Line As String
        Dim ForwardDirection As Integer

        Dim TotalLines As Integer = 0
        Dim IndentedLine As String

        ParsedText = Split(SourceText, vbCrLf)

        For Each Line In ParsedText
            TotalLines += 1

            IndentedLine = ""
            For ForwardDirection = 1 To IndentCount
                IndentedLine += vbTab
            Next
            IndentedLine += Line

            IndentedTestBlock += IndentedLine
            ' TotalLines counts the lines seen so far; comparing it with the array length
            ' suppresses the break after the last line, so the block never ends in an empty line.
            If TotalLines <> ParsedText.Length Then
                IndentedTestBlock += vbCrLf
            End If
        Next

        Return IndentedTestBlock

    End Function

    ''' <summary>
    ''' Produces the message and stack trace of an exception, then recurses into its inner exception
    ''' chain until an InnerException is Nothing. Each inner level is labelled "Inner Exception:"
    ''' and indented one tab by IndentTextBlock. That indent is applied to text that already holds
    ''' the deeper levels, so an exception two levels down ends up with two tabs.
    ''' </summary>
    Private Shared Function GenerateFullExceptionMessage(ByVal SourceException As Exception, ByVal IsInnerException As Boolean) As String
        Dim FullMessageText As String = ""

        If IsInnerException Then
            FullMessageText += "Inner Exception:"
            FullMessageText += vbCrLf
        End If

        ' StackTrace is Nothing for an exception that was never thrown; VB string concatenation
        ' treats that as empty, so only the line break follows the message.
        FullMessageText += SourceException.Message + vbCrLf + SourceException.StackTrace

        If Not IsNothing(SourceException.InnerException) Then
            FullMessageText += vbCrLf + IndentTextBlock(GenerateFullExceptionMessage(SourceException.InnerException, True), 1)
        End If

        Return FullMessageText

    End Function

#End Region

#Region " General "

    ''' <summary>
    ''' Base form for ordinary entries: the body is indented one tab per line before WriteLog adds
    ''' the timestamped header.
    ''' </summary>
    Public Shared Sub WriteGeneralLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteLog(Header, IndentTextBlock(Body, 1), StackTrace)
    End Sub

    ''' <summary>
    ''' This overload and the ones below only turn a StringBuilder into text or a MethodInfo into
    ''' its Name and then delegate, so all general entries share one format.
    ''' </summary>
    Public Shared Sub WriteGeneralLog(ByVal Header As String, ByVal Body As System.Text.StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteGeneralLog(Header, Body.ToString(), StackTrace)
    End Sub

    ''' <summary>
    ''' The header is just the method name, without its declaring type or parameters.
    ''' </summary>
    Public Shared Sub WriteGeneralLog(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteGeneralLog(CurrentMethod.Name, Body, StackTrace)
    End Sub

    Public Shared Sub WriteGeneralLog(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal Body As System.Text.StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteGeneralLog(CurrentMethod.Name, Body.ToString(), StackTrace)
    End Sub

#End Region

#Region " Warning Log "

    ''' <summary>
    ''' Same as a general entry, but the fixed marker put in front of the header sets warnings apart
    ''' from other entries in the file.
    ''' </summary>
    Public Shared Sub WriteWarningLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteLog("*** WARNING *** - " + Header, IndentTextBlock(Body, 1), StackTrace)
    End Sub

    Public Shared Sub WriteWarningLog(ByVal Header As String, ByVal Body As System.Text.StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteWarningLog(Header, Body.ToString(), StackTrace)
    End Sub

#End Region

#Region " Error Log "

    ''' <summary>
    ''' Error form of the general entry: the marker precedes the header, and the body gets the
    ''' one-tab indent.
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal Header As String, ByVal Body As String, Optional ByVal StackTrace As Boolean = False)
        WriteLog("*** ERROR *** - " + Header, IndentTextBlock(Body, 1), StackTrace)
    End Sub

    ''' <summary>
    ''' Logs an exception under the method name with its whole inner-exception chain. Unlike the
    ''' text overloads, the outer message and trace are not indented; only the inner levels are.
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal SourceExecption As System.Exception, Optional ByVal StackTrace As Boolean = False)
        WriteLog("*** EXECEPTION ERROR *** -> " + CurrentMethod.Name, GenerateFullExceptionMessage(SourceExecption, False), StackTrace)
    End Sub

    Public Shared Sub WriteErrorLog(ByVal Header As String, ByVal Body As System.Text.StringBuilder, Optional ByVal StackTrace As Boolean = False)
        WriteErrorLog(Header, Body.ToString(), StackTrace)
    End Sub

#End Region

#Region " Windowset "

    ''' <summary>
    ''' Writes a snapshot of a window set: identity fields, shape, facing, grow size and start
    ''' position, then its positive dimensions and its visible layout answers. windowset must not be
    ''' Nothing, because its DisplayName is read before any check. The body lines are built with tab
    ''' and nl directly, so the body goes to WriteLog without IndentTextBlock.
    ''' </summary>
    Public Shared Sub WriteWindowsetInfo(ByVal windowset As WeltaRia.AWindowset, Optional ByVal StackTrace As Boolean = False)
        Dim Header As String = windowset.DisplayName + " - Windowset Information"
        Dim Body As New Text.StringBuilder()

        Body.Append(tab + "Display Name: " + windowset.DisplayName)
        Body.Append(nl + "Name: " + windowset.Name)
        Body.Append(nl + "WSID: " + windowset.WSID.ToString())
        Body.Append(nl + "Shape: " + windowset.Shape.ToString())
        Body.Append(nl + "Facing: " + windowset.Facing.ToString())
        Body.Append(nl + "Always Mirror Mulls: " + windowset.AlwaysMirrorMulls.ToString())
        Body.Append(nl + "Grow Size: " + windowset.GrowSize.ToString())
        Body.Append(nl + "Dimensions:")
        Body.Append(nl + tab + "Start X: " + windowset.StartX.ToString())
        Body.Append(nl + tab + "Start Y: " + windowset.StartY.ToString())


        ' Only dimensions whose Value is above 0 are listed, so zero or negative ones are left
        ' out. They appear under the Dimensions heading after Start X and Start Y, one extra tab
        ' deeper.
        If Not IsNothing(windowset.Dimensions) AndAlso windowset.Dimensions.Count > 0 Then
            For Each objDimension As Dimension In windowset.Dimensions
                If objDimension.Value > 0 Then
                    Body.Append(nl + tab + objDimension.DisplayName + ": " + objDimension.Value.ToString())
                End If
            Next objDimension
        End If

        ' The heading is written whenever at least one question exists, so it can still appear
        ' with nothing under it when every question is hidden.
        If Not IsNothing(windowset.LayoutQuestions) AndAlso windowset.LayoutQuestions.Count > 0 Then
            Body.Append(nl + "Layout Questions:")
            For Each objQuestion As Question In windowset.LayoutQuestions
                If objQuestion.Visible Then
                    ' Dimension-type questions report their numeric value; every other question
                    ' type reports its string answer.
                    Select Case objQuestion.QuestionType
                        Case QuestionTypes.DimensionOptional, QuestionTypes.DimensionRequired
                            Body.Append(nl + tab + objQuestion.DisplayName + ": " + objQuestion.CurrentFloatValue.ToString())
                        Case Else
                            Body.Append(nl + tab + objQuestion.DisplayName + ": " + objQuestion.CurrentStringValue)
                    End Select
                End If
            Next objQuestion
        End If

        WriteLog(Header, Body.ToString(), StackTrace)
    End Sub

    ''' <summary>
    ''' Window counterpart of the window set snapshot: identity, sub unit type, type, facing, wrap
    ''' ID, start position and positive dimensions, with no layout questions. window must not be
    ''' Nothing, since ShortDescription is read first.
    ''' </summary>
    Public Shared Sub WriteWindowInfo(ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        Dim Header As String = window.ShortDescription + " - Window Information"

        Dim Body As New System.Text.StringBuilder()
        Body.Append(tab + "Short Description: " + window.ShortDescription)
        Body.Append(nl + "Sub Unit Type: " + window.SubUnitType.ToString())
        Body.Append(nl + "WID: " + window.WID.ToString())
        ' The line labelled Shape reports the window's WindowType value.
        Body.Append(nl + "Shape: " + window.WindowType.ToString())
        Body.Append(nl + "Facing: " + window.Facing.ToString())
        Body.Append(nl + "Wrap ID: " + window.WrapID.ToString())
        Body.Append(nl + "Dimensions:")
        Body.Append(nl + tab + "Start X: " + window.StartX.ToString())
        Body.Append(nl + tab + "Start Y: " + window.StartY.ToString())

        If Not IsNothing(window.Dimensions) AndAlso window.Dimensions.Count > 0 Then
            For Each objDimension As Dimension In window.Dimensions
                If objDimension.Value > 0 Then
                    Body.Append(nl + tab + objDimension.DisplayName + ": " + objDimension.Value.ToString())
                End If
            Next objDimension
        End If

        WriteLog(Header, Body.ToString(), StackTrace)

    End Sub

    ''' <summary>
    ''' Writes one numbered block per glass entry of the window, covering its shape, size and start
    ''' position, plus the DO size and DO start position. When the window is Nothing or has no
    ''' glass, nothing is logged, so the empty header built for that case is never written.
    ''' </summary>
    Public Shared Sub WriteGlassInfo(ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        Dim Header As String = If(window Is Nothing, "", window.ShortDescription + " - Glass Information")

        Dim Body As New System.Text.StringBuilder()
        Dim GS As Glass
        If Not IsNothing(window) AndAlso Not IsNothing(window.glass) AndAlso window.glass.Count > 0 Then
            Dim i As Integer = 1
            For Each GS In window.glass
                ' Separator between blocks: every block after the first starts on a new line, and
                ' the first has no leading break.
                If Body.Length > 0 Then Body.Append(vbCrLf)

                ' Numbering starts at 1. The "Glass #n" line is not indented, while each field
                ' after it follows a CRLF and a tab.
                Body.Append("Glass #" + i.ToString() + vbCrLf + vbTab)
                Body.Append("Glass Shape: " + GS.GlassShape.ToString() + vbCrLf + vbTab)
                Body.Append("Glass Width: " + GS.Width.ToString() + vbCrLf + vbTab)
                Body.Append("Glass Height: " + GS.Height.ToString() + vbCrLf + vbTab)
                Body.Append("Glass Start X: " + GS.StartX.ToString() + vbCrLf + vbTab)
                Body.Append("Glass Start Y: " + GS.StartY.ToString() + vbCrLf + vbTab)
                Body.Append("Glass DO Width: " + GS.DOWidth.ToString() + vbCrLf + vbTab)
                Body.Append("Glass DO Height: " + GS.DOHeight.ToString() + vbCrLf + vbTab)
                Body.Append("Glass DO Start X: " + GS.DOStartX.ToString() + vbCrLf + vbTab)
                Body.Append("Glass DO Start Y: " + GS.DOStartY.ToString())

                i += 1
            Next
            WriteLog(Header, Body.ToString(), StackTrace)
        End If


    End Sub

#End Region

#Region " Widoset Dimension Changes "

    ''' <summary>
    ''' Logs a before/after pair for a window set dimension, with the window set's display name
    ''' appended to the header. Nothing is written when windowset is Nothing. Either dimension may
    ''' be Nothing, and its section is then left out, so with both missing an entry with an empty
    ''' body is still written. A present current answer is listed one tab deeper than its dimension.
    ''' </summary>
    Public Shared Sub WriteWindowSetDimensionChange(ByVal Header As String, ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal windowset As WeltaRia.AWindowset, Optional ByVal StackTrace As Boolean = False)

        Dim Body As New Text.StringBuilder

        If IsNothing(windowset) Then Exit Sub

        If Not IsNothing(NewDimension) Then
            Body.Append(tab + "- New Dimension - ")
            Body.Append(nl + tab + "Backend Name: " + NewDimension.BackendName)
            Body.Append(nl + tab + "Type: " + NewDimension.QuestionType.ToString())
            Body.Append(nl + tab + "Dispaly Name: " + NewDimension.DisplayName)
            Body.Append(nl + tab + "Value: " + NewDimension.Value.ToString())
            Body.Append(nl + tab + "Visible: " + NewDimension.Visible.ToString())

            If Not IsNothing(NewDimension.CurrentAnswer) Then
                Body.Append(nl + tab + "<<<- Current Answer Details ->>>")
                Body.Append(nl + tab + tab + "Backend Name: " + NewDimension.CurrentAnswer.BackendName)
                Body.Append(nl + tab + tab + "Display Name: " + NewDimension.CurrentAnswer.DisplayName)
                Body.Append(nl + tab + tab + "String Value: " + NewDimension.CurrentAnswer.StringValue)
                Body.Append(nl + tab + tab + "Visible: " + NewDimension.CurrentAnswer.Visible.ToString())
            End If
        End If

        ' The old section starts with nl rather than tab, so when no new dimension was given the
        ' body begins with a line break.
        If Not IsNothing(OldDimension) Then
            Body.Append(nl + "- Old Dimension - ")
            Body.Append(nl + tab + "Backend Name: " + OldDimension.BackendName)
            Body.Append(nl + tab + "Type: " + OldDimension.QuestionType.ToString())
            Body.Append(nl + tab + "Dispaly Name: " + OldDimension.DisplayName)
            Body.Append(nl + tab + "Value: " + OldDimension.Value.ToString())
            Body.Append(nl + tab + "Visible: " + OldDimension.Visible.ToString())

            If Not IsNothing(OldDimension.CurrentAnswer) Then
                Body.Append(nl + tab + "<<<- Current Answer Details ->>>")
                Body.Append(nl + tab + tab + "Backend Name: " + OldDimension.CurrentAnswer.BackendName)
                Body.Append(nl + tab + tab + "Display Name: " + OldDimension.CurrentAnswer.DisplayName)
                Body.Append(nl + tab + tab + "String Value: " + OldDimension.CurrentAnswer.StringValue)
                Body.Append(nl + tab + tab + "Visible: " + OldDimension.CurrentAnswer.Visible.ToString())
            End If
        End If

        WriteLog(Header + " - " + windowset.DisplayName, Body.ToString(), StackTrace)
    End Sub

    Public Shared Sub WriteWindowSetDimensionChange(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal windowset As WeltaRia.AWindowset, Optional ByVal StackTrace As Boolean = False)
        WriteWindowSetDimensionChange(CurrentMethod.Name, NewDimension, OldDimension, windowset, StackTrace)
    End Sub

#End Region

#Region " Window Question Changes "


    ''' <summary>
    ''' Logs a before/after pair for a window question, listing both the string and the float value
    ''' of each. Unlike the dimension variants, a Nothing NewQuestion drops the whole entry.
    ''' OldQuestion may be Nothing, and its section is then left out. window must also be present,
    ''' because its ShortDescription completes the header.
    ''' </summary>
    Public Shared Sub WriteWindowQuestionChange(ByVal Header As String, ByVal NewQuestion As WeltaRia.Question, ByVal OldQuestion As WeltaRia.Question, ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim Body As New Text.StringBuilder

        If IsNothing(NewQuestion) Then Exit Sub
        If IsNothing(window) Then Exit Sub

        If Not IsNothing(NewQuestion) Then
            Body.Append(tab + "- New Question -")
            Body.Append(nl + tab + "Backend Name: " + NewQuestion.BackendName)
            Body.Append(nl + tab + "Type: " + NewQuestion.QuestionType.ToString())
            Body.Append(nl + tab + "Dispaly Name: " + NewQuestion.DisplayName)
            Body.Append(nl + tab + "Current String Vale: " + NewQuestion.CurrentStringValue)
            Body.Append(nl + tab + "Current Float Value: " + NewQuestion.CurrentFloatValue.ToString())
            Body.Append(nl + tab + "Visible: " + NewQuestion.Visible.ToString())

            If Not IsNothing(NewQuestion.CurrentAnswer) Then
                Body.Append(nl + tab + "<<<- Current Answer Details ->>>")
                Body.Append(nl + tab + tab + "Backend Name: " + NewQuestion.CurrentAnswer.BackendName)
                Body.Append(nl + tab + tab + "Display Name: " + NewQuestion.CurrentAnswer.DisplayName)
                Body.Append(nl + tab + tab + "String Value: " + NewQuestion.CurrentAnswer.StringValue)
                Body.Append(nl + tab + tab + "Visible: " + NewQuestion.CurrentAnswer.Visible.ToString())
            End If
        End If

        If Not IsNothing(OldQuestion) Then
            Body.Append(nl + "- Old Question -")
            Body.Append(nl + tab + "Backend Name: " + OldQuestion.BackendName)
            Body.Append(nl + tab + "Type: " + OldQuestion.QuestionType.ToString())
            Body.Append(nl + tab + "Dispaly Name: " + OldQuestion.DisplayName)
            Body.Append(nl + tab + "Current String Vale: " + OldQuestion.CurrentStringValue)
            Body.Append(nl + tab + "Current Float Value: " + OldQuestion.CurrentFloatValue.ToString())
            Body.Append(nl + tab + "Visible: " + OldQuestion.Visible.ToString())

            If Not IsNothing(OldQuestion.CurrentAnswer) Then
                Body.Append(nl + tab + "<<<- Current Answer Details ->>>")
                Body.Append(nl + tab + tab + "Backend Name: " + OldQuestion.CurrentAnswer.BackendName)
                Body.Append(nl + tab + tab + "Display Name: " + OldQuestion.CurrentAnswer.DisplayName)
                Body.Append(nl + tab + tab + "String Value: " + OldQuestion.CurrentAnswer.StringValue)
                Body.Append(nl + tab + tab + "Visible: " + OldQuestion.CurrentAnswer.Visible.ToString())
            End If
        End If

        WriteLog(Header + " - " + window.ShortDescription, Body.ToString(), StackTrace)
    End Sub

    Public Shared Sub WriteWindowQuestionChange(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal NewQuestion As WeltaRia.Question, ByVal OldQuestion As WeltaRia.Question, ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteWindowQuestionChange(CurrentMethod.Name, NewQuestion, OldQuestion, window, StackTrace)
    End Sub

#End Region

#Region " Widow Dimension Changes "

    ''' <summary>
    ''' Window version of the dimension change entry, with the same layout as the window set form
    ''' and the header completed by the window's ShortDescription. Nothing is written when window is
    ''' Nothing, and either dimension may be missing.
    ''' </summary>
    Public Shared Sub WriteWindowDimensionChange(ByVal Header As String, ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)

        Dim Body As New Text.StringBuilder

        If IsNothing(window) Then Exit Sub

        If Not IsNothing(NewDimension) Then
            Body.Append(tab + "- New Dimension -")
            Body.Append(nl + tab + "Backend Name: " + NewDimension.BackendName)
            Body.Append(nl + tab + "Type: " + NewDimension.QuestionType.ToString())
            Body.Append(nl + tab + "Dispaly Name: " + NewDimension.DisplayName)
            Body.Append(nl + tab + "Value: " + NewDimension.Value.ToString())
            Body.Append(nl + tab + "Visible: " + NewDimension.Visible.ToString())

            If Not IsNothing(NewDimension.CurrentAnswer) Then
                Body.Append(nl + tab + "<<<- Current Answer Details ->>>")
                Body.Append(nl + tab + tab + "Backend Name: " + NewDimension.CurrentAnswer.BackendName)
                Body.Append(nl + tab + tab + "Display Name: " + NewDimension.CurrentAnswer.DisplayName)
                Body.Append(nl + tab + tab + "String Value: " + NewDimension.CurrentAnswer.StringValue)
                Body.Append(nl + tab + tab + "Visible: " + NewDimension.CurrentAnswer.Visible.ToString())
            End If
        End If

        If Not IsNothing(OldDimension) Then
            Body.Append(nl + "- Old Dimension -")
            Body.Append(nl + tab + "Backend Name: " + OldDimension.BackendName)
            Body.Append(nl + tab + "Type: " + OldDimension.QuestionType.ToString())
            Body.Append(nl + tab + "Dispaly Name: " + OldDimension.DisplayName)
            Body.Append(nl + tab + "Value: " + OldDimension.Value.ToString())
            Body.Append(nl + tab + "Visible: " + OldDimension.Visible.ToString())

            If Not IsNothing(OldDimension.CurrentAnswer) Then
                Body.Append(nl + tab + "<<<- Current Answer Details ->>>")
                Body.Append(nl + tab + tab + "Backend Name: " + OldDimension.CurrentAnswer.BackendName)
                Body.Append(nl + tab + tab + "Display Name: " + OldDimension.CurrentAnswer.DisplayName)
                Body.Append(nl + tab + tab + "String Value: " + OldDimension.CurrentAnswer.StringValue)
                Body.Append(nl + tab + tab + "Visible: " + OldDimension.CurrentAnswer.Visible.ToString())
            End If
        End If

        WriteLog(Header + " - " + window.ShortDescription, Body.ToString(), StackTrace)

    End Sub

    Public Shared Sub WriteWindowDimensionChange(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteWindowDimensionChange(CurrentMethod.Name, NewDimension, OldDimension, window, StackTrace)
    End Sub

#End Region

#Region " FilterStandardSizes List<String> "

    ''' <summary>
    ''' Lists size strings one per line, each indented one tab: the first gets a tab and the rest
    ''' get nl. For example, {"24x36", "30x48"} yields a tab, 24x36, CRLF, a tab, 30x48. A Nothing
    ''' list or window skips the entry, and an empty array leaves the body empty, so nothing is
    ''' written either.
    ''' </summary>
    Public Shared Sub WriteFilterStandardSize(ByVal Header As String, ByVal SizeList() As String, ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        Dim Body As New Text.StringBuilder

        If IsNothing(SizeList) Then Exit Sub
        If IsNothing(window) Then Exit Sub

        Dim i As Integer

        If Not IsNothing(SizeList) AndAlso SizeList.Length > 0 Then
            For i = 0 To UBound(SizeList)
                If i <> 0 Then
                    Body.Append(nl)
                Else
                    Body.Append(tab)
                End If
                Body.Append(SizeList(i))
            Next
        End If

        ' The guard checks the body length rather than the list length; any non-empty list passes,
        ' even one holding only Nothing entries, because at least one tab is appended.
        If Body.Length > 0 Then
            WriteLog(Header + " - " + window.ShortDescription, Body.ToString(), StackTrace)
        End If

    End Sub

    Public Shared Sub WriteFilterStandardSize(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal SizeList() As String, ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteFilterStandardSize(CurrentMethod.Name, SizeList, window, StackTrace)
    End Sub

#End Region

#Region " FilterStandardSizes loStringList "

    ''' <summary>
    ''' Produces the same output as the array form, for a generic List; an empty list writes
    ''' nothing.
    ''' </summary>
    Public Shared Sub WriteFilterStandardSize(ByVal Header As String, ByVal SizeList As System.Collections.Generic.List(Of String), ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        Dim Body As New Text.StringBuilder

        If IsNothing(SizeList) Then Exit Sub
        If IsNothing(window) Then Exit Sub

        Dim i As Integer

        If Not IsNothing(SizeList) AndAlso SizeList.Count > 0 Then
            For i = 0 To SizeList.Count - 1
                If i <> 0 Then
                    Body.Append(nl)
                Else
                    Body.Append(tab)
                End If
                Body.Append(SizeList(i))
            Next
        End If

        If Body.Length > 0 Then
            WriteLog(Header + " - " + window.ShortDescription, Body.ToString(), StackTrace)
        End If

    End Sub

    Public Shared Sub WriteFilterStandardSize(ByVal CurrentMethod As System.Reflection.MethodInfo, ByVal SizeList As System.Collections.Generic.List(Of String), ByVal window As WeltaRia.AWindow, Optional ByVal StackTrace As Boolean = False)
        WriteFilterStandardSize(CurrentMethod.Name, SizeList, window, StackTrace)
    End Sub

#End Region

End Class
