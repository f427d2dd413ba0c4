Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Threading


''' <summary>
''' Shared constants and language and answer helpers for quoting. Everything here is Shared, so
''' callers use it without creating an instance.
''' </summary>
Public Class CommonConstants
    Inherits WeltaRia.PKLibrary.NonCS_CommonConstants

    ' XL XR = Active / Passive
    Public Const OperationValue_DoubleEntryDoorXL_XR As String = "Active / Passive"

    ' O XL = Fixed / Left
    Public Const OperationValue_DoubleSwingingDoorO_XL As String = "Fixed / Left"

    ' XR O = Right / Fixed
    Public Const OperationValue_DoubleSwingingDoorXR_O As String = "Right / Fixed"

    ' O XR = Fixed / Right
    Public Const OperationValue_DoubleSwingingDoorO_XR As String = "Fixed / Right"

    ' XL O = Left / Fixed
    Public Const OperationValue_DoubleSwingingDoorXL_O As String = "Left / Fixed"

    ' XL XR XR = Left Vent SL / Right / Right Vent SL
    Public Const OperationValue_TripleEntryDoorXL_XR_XR As String = "Left Vent SL / Right / Right Vent SL"

    ' XL XL XR = Left Vent SL / Left / Right Vent SL
    Public Const OperationValue_TripleEntryDoorXL_XL_XR As String = "Left Vent SL / Left / Right Vent SL"

    ' XL XL O = Left Vent SL / Left / Fixed
    Public Const OperationValue_TripleEntryDoorXL_XL_O As String = "Left Vent SL / Left / Fixed"

    ' XL XR O = Passive / Active / Fixed
    Public Const OperationValue_TripleEntryDoorXL_XR_O As String = "Passive / Active / Fixed"

    ' O XL XR = Fixed / Passive / Active
    Public Const OperationValue_TripleEntryDoorO_XL_XR As String = "Fixed / Passive / Active"

    ' O XR XR = Fixed / Right / Right Vent SL
    Public Const OperationValue_TripleEntryDoorO_XR_XR As String = "Fixed / Right / Right Vent SL"

    ' XL O O = Left / Fixed / Fixed
    Public Const OperationValue_TripleEntryDoorXL_O_O As String = "Left / Fixed / Fixed"

    ' XR O O = Right / Fixed / Fixed
    Public Const OperationValue_TripleEntryDoorXR_O_O As String = "Right / Fixed / Fixed"

    ' O XL O = Fixed / Left / Fixed
    Public Const OperationValue_TripleEntryDoorO_XL_O As String = "Fixed / Left / Fixed"

    ' O XR O = Fixed / Right / Fixed
    Public Const OperationValue_TripleEntryDoorO_XR_O As String = "Fixed / Right / Fixed"

    ' O O XL = Fixed / Fixed / Left
    Public Const OperationValue_TripleEntryDoorO_O_XL As String = "Fixed / Fixed / Left"

    ' O O XR = Fixed / Fixed / Right
    Public Const OperationValue_TripleEntryDoorO_O_XR As String = "Fixed / Fixed / Right"

    ' O L R = Fixed / Left / Right Vent SL
    Public Const OperationValue_TripleEntryDoorO_L_R As String = "Fixed / Left / Right Vent SL"

    ' L L R = Left Vent SL / Active / Passive
    Public Const OperationValue_TripleEntryDoorL_L_R As String = "Left Vent SL / Active / Passive"

    ' L R O = Left Vent SL / Right / Fixed
    Public Const OperationValue_TripleEntryDoorL_R_O As String = "Left Vent SL / Right / Fixed"

    ' O O O XL = Fixed / Fixed / Fixed / Left
    Public Const OperationValue_QuadEntryDoorO_O_O_XL As String = "Fixed / Fixed / Fixed / Left"

    ' O O O XR = Fixed / Fixed / Fixed / Right
    Public Const OperationValue_QuadEntryDoorO_O_O_XR As String = "Fixed / Fixed / Fixed / Right"

    ' O O XL O = Fixed / Fixed / Left / Fixed
    Public Const OperationValue_QuadEntryDoorO_O_XL_O As String = "Fixed / Fixed / Left / Fixed"

    ' O O XR O = Fixed / Fixed / Right / Fixed
    Public Const OperationValue_QuadEntryDoorO_O_XR_O As String = "Fixed / Fixed / Right / Fixed"

    ' O XL O O = Fixed / Left / Fixed / Fixed
    Public Const OperationValue_QuadEntryDoorO_XL_O_O As String = "Fixed / Left / Fixed / Fixed"

    ' O XR O O = Fixed / Right / Fixed / Fixed
    Public Const OperationValue_QuadEntryDoorO_XR_O_O As String = "Fixed / Right / Fixed / Fixed"

    ' XL O O O = Left / Fixed / Fixed / Fixed
    Public Const OperationValue_QuadEntryDoorXL_O_O_O As String = "Left / Fixed / Fixed / Fixed"

    ' XR O O O = Right / Fixed / Fixed / Fixed
    Public Const OperationValue_QuadEntryDoorXR_O_O_O As String = "Right / Fixed / Fixed / Fixed"

    ' XL XR O O = Passive / Active / Fixed / Fixed
    Public Const OperationValue_QuadEntryDoorXL_XR_O_O As String = "Passive / Active / Fixed / Fixed"

    ' O XL XR O = Fixed / Passive / Active / Fixed
    Public Const OperationValue_QuadEntryDoorO_XL_XR_O As String = "Fixed / Passive / Active / Fixed"

    ' O O XL XR = Fixed / Fixed / Passive / Active
    Public Const OperationValue_QuadEntryDoorO_O_XL_XR As String = "Fixed / Fixed / Passive / Active"

    ' XL XR O XR = Left Vent SL / Right / Fixed / Right Vent SL
    Public Const OperationValue_QuadEntryDoorXL_XR_O_XR As String = "Left Vent SL / Right / Fixed / Right Vent SL"

    ' XL XL O XR = Left Vent SL / Left / Fixed / Right Vent SL
    Public Const OperationValue_QuadEntryDoorXL_XL_O_XR As String = "Left Vent SL / Left / Fixed / Right Vent SL"

    ' XL O XR XR = Left Vent SL / Fixed / Right / Right Vent SL
    Public Const OperationValue_QuadEntryDoorXL_O_XR_XR As String = "Left Vent SL / Fixed / Right / Right Vent SL"

    ' XL O XL XR = Left Vent SL / Fixed / Left / Right Vent SL
    Public Const OperationValue_QuadEntryDoorXL_O_XL_XR As String = "Left Vent SL / Fixed / Left / Right Vent SL"

    ' XL XL XR XR = Left Vent SL / Passive / Active / Right Vent SL
    Public Const OperationValue_QuadEntryDoorXL_XL_XR_XR As String = "Left Vent SL / Passive / Active / Right Vent SL"


    ''' <summary>
    ''' These are Const values, so referencing assemblies compile the values into their own code.
    ''' After changing one, rebuild those assemblies too.
    ''' </summary>
    Public Const SubUnitBreakoutsEnabled As Boolean = False
    Public Const BreakoutGlassSubUnits As Boolean = False
    Public Const BreakoutSashSubUnits As Boolean = False
    Public Const BreakoutSlabSubUnits As Boolean = False

    Public Const UseBackendNameForDescriptionFormatting As Boolean = True
    Public Const UseBackendNameForImages As Boolean = True

    Public Const TruncatedHipParametricName As String = "TruncatedHip"

#Region "Standard Quote Reports AttrTableIDs for Description"
    ''' <summary>
    ''' The IDs are kept as strings, so they are compared as text and never parsed as numbers.
    ''' </summary>
    Public Const Description_AttrTableID_OverallSettings As String = "12"
    Public Const Description_AttrTableID_GroupSettings As String = "13"
    Public Const Description_AttrTableID_OptionSettings As String = "14"
#End Region

    Public Shared Function IsEnglishClient(Optional ByVal oCommon As WeltaRia.MIREVELCommon = Nothing, Optional ByVal oWindow As WeltaRia.Window = Nothing) As Boolean
        ' The result depends only on the current thread's culture. For example, "en-CA" gives "EN"
        ' and returns True, while "fr-CA" returns False.
        Return (Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName.ToString.ToUpper = "EN")
    End Function

    ''' <summary>
    ''' Returns True only when address3 is "EN", in any case. The header language can then turn the
    ''' result off, but it can never turn it on. If the quote header or its nodes are missing, the
    ''' values are empty strings and the result is False.
    ''' </summary>
    Public Shared Function TranslateToEnglish(ByVal oCommon As WeltaRia.MIREVELCommon) As Boolean
        Dim strCorStateProv = GetXMLNodeInnerStringFromQuoteHeader(oCommon, "Billing/BillingAddress/address3")
        Dim strQuoteHeaderLanguage As String = GetXMLNodeInnerStringFromQuoteHeader(oCommon, "QuoteHeaderData/QuoteHeader/Configurable16")
        Dim bTranslateToEnglish As Boolean = False
        If UCase(strCorStateProv) = "EN" Then
            bTranslateToEnglish = True
            ' "ENG" is tested before "FR", so a value holding both, such as "ENG/FR", counts as
            ' English.
            If UCase(strQuoteHeaderLanguage).Contains("ENG") Or UCase(strQuoteHeaderLanguage).Contains("ANG") Then
                bTranslateToEnglish = True
            ElseIf UCase(strQuoteHeaderLanguage).Contains("FR") Then
                bTranslateToEnglish = False
            End If
        End If
        Return bTranslateToEnglish
    End Function

    ''' <summary>
    ''' Returns True when any window's "Unit Type" group name contains "é" or an apostrophe. Once
    ''' the flag is True, nothing later sets it back to False.
    ''' </summary>
    Public Shared Function IsFrenchClient(Optional ByVal oCommon As WeltaRia.MIREVELCommon = Nothing, Optional ByVal oWindow As WeltaRia.Window = Nothing) As Boolean
        Dim bIsFrench As Boolean = False
        If oCommon IsNot Nothing Then
            Dim win As WeltaRia.Window
            For Each win In oCommon.Windows
                If win.QuestionGroups("Unit Type") IsNot Nothing Then
                    If win.QuestionGroups("Unit Type").Name.Contains("é") Or win.QuestionGroups("Unit Type").Name.Contains("'") Then bIsFrench = True
                End If
            Next
        End If
        If oWindow IsNot Nothing AndAlso oWindow.QuestionGroups("Unit Type") IsNot Nothing Then
            If oWindow.QuestionGroups("Unit Type").Name.Contains("é") Or oWindow.QuestionGroups("Unit Type").Name.Contains("'") Then bIsFrench = True
        End If

        ' The culture check runs only when no group name has marked the client as French.
        If Not bIsFrench Then bIsFrench = (Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName.ToString.ToUpper = "FR")
        Return bIsFrench
    End Function

    Public Shared Function TranslateToFrench(ByVal oCommon As WeltaRia.MIREVELCommon) As Boolean
        Dim strCorStateProv As String = Nothing
        Dim bTranslateToFrench As Boolean = False
        Dim strQuoteHeaderLanguage As String = ""
        strCorStateProv = GetXMLNodeInnerStringFromQuoteHeader(oCommon, "Billing/BillingAddress/address3")
        strQuoteHeaderLanguage = GetXMLNodeInnerStringFromQuoteHeader(oCommon, "QuoteHeaderData/QuoteHeader/Configurable16")
        ' Only "SE" or "FR" in address3 gives French by default. The header language then decides
        ' the result: "ENG" or "ANG" switches it to English, even if "FR" also appears in the
        ' value.
        If UCase(strCorStateProv) = "SE" Or UCase(strCorStateProv) = "FR" Then
            bTranslateToFrench = True
            If UCase(strQuoteHeaderLanguage).Contains("ENG") Or UCase(strQuoteHeaderLanguage).Contains("ANG") Then
                bTranslateToFrench = False
            ElseIf UCase(strQuoteHeaderLanguage).Contains("FR") Then
                bTranslateToFrench = True
            End If
        End If
        Return bTranslateToFrench
    End Function

    Public Shared Function GetQuestionCurrentBackEndValue(ByVal oW As WeltaRia.AWindow, ByVal strQG As String, ByVal strQ As String,
                                       Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        ' Returns an empty string when the window or the group is missing. A missing question
        ' gives an empty string from the Question overload.
        If oW IsNot Nothing Then
            Dim qg As WeltaRia.QuestionGroup = oW.QuestionGroups(strQG)
            If qg IsNot Nothing Then
                Dim q As WeltaRia.Question = qg.Questions(strQ)
                Return GetQuestionCurrentBackEndValue(q, bCheckVisiblity, strStringValue)
            End If
        End If
        Return ""
    End Function

    Public Shared Function GetQuestionCurrentBackEndValue(ByVal oWrap As WeltaRia.VSAWrapping, ByVal strQG As String, ByVal strQ As String,
                    Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        If oWrap IsNot Nothing Then
            Dim qg As WeltaRia.QuestionGroup = oWrap.QuestionGroups(strQG)
            If qg IsNot Nothing Then
                Dim q As WeltaRia.Question = qg.Questions(strQ)
                Return GetQuestionCurrentBackEndValue(q, bCheckVisiblity, strStringValue)
            End If
        End If
        Return ""
    End Function

    Public Shared Function GetQuestionCurrentBackEndValue(ByVal oGrilleApp As WeltaRia.AGrilleApp, ByVal strQ As String, _
             Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        ' With an empty Questions collection, the lookup is skipped and an empty string is
        ' returned.
        If Not oGrilleApp Is Nothing AndAlso oGrilleApp.Questions.Count > 0 Then
            Dim q As WeltaRia.Question = oGrilleApp.Questions(strQ)
            Return GetQuestionCurrentBackEndValue(q, bCheckVisiblity, strStringValue)
        End If
        Return ""
    End Function
    Public Shared Function GetQuestionCurrentBackEndValue(ByVal oQ As WeltaRia.Question, _
                             Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        If oQ IsNot Nothing Then
            ' This call can change oQ.CurrentAnswer before it is read, so reading a value can
            ' alter the question's state.
            ValidateCurrentAnswer(oQ)

            ' strStringValue is set before the visibility test. A hidden question with
            ' bCheckVisiblity True therefore returns an empty string, but strStringValue still
            ' holds the backend name.
            strStringValue = oQ.CurrentAnswerBackendName
            If bCheckVisiblity Then
                ' A question that is hidden but set to cLFOverriddisplayed is treated as shown.
                If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.cLFOverriddisplayed Then
                    Return strStringValue
                End If
            Else
                Return strStringValue
            End If
        End If
        Return ""
    End Function


    ''' <summary>
    ''' oQ must not be Nothing. The current answer is moved to the first visible answer when there
    ''' is no current answer or when the matching answer is hidden. If no answer is visible, the
    ''' current answer stays unchanged, or stays Nothing.
    ''' </summary>
    Public Shared Sub ValidateCurrentAnswer(ByVal oQ As WeltaRia.Question)
        If oQ.CurrentAnswer Is Nothing Then
            Dim ans As WeltaRia.Answer
            For Each ans In oQ.Answers
                If ans.Visible Then
                    oQ.CurrentAnswer = ans
                    Exit For
                End If
            Next
        Else
            Dim ans As WeltaRia.Answer
            For Each ans In oQ.Answers
                ' Answers are matched by their string value, not by reference. If no answer
                ' matches, the current answer is left as it is.
                If oQ.CurrentStringValue = ans.StringValue Then
                    If ans.Visible Then
                        Exit For
                    Else
                        Dim ans2 As WeltaRia.Answer
                        For Each ans2 In oQ.Answers
                            If ans2.Visible Then
                                oQ.CurrentAnswer = ans2
                                Exit For
                            End If
                        Next
                    End If
                    ' Only the first answer with a matching string value is checked. The loop
                    ' stops here, so a later answer with the same value is never reached.
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the "Value" attribute of the node, not its inner text. The path is relative to the
    ''' document element; for example, "Billing/BillingAddress/address3" is looked up under the
    ''' root. SourceCommon and its LibraryObject must not be Nothing.
    ''' </summary>
    Public Shared Function GetXMLNodeInnerStringFromQuoteHeader(ByVal SourceCommon As WeltaRia.VSACommon, ByVal NodePathAndName As String) As String
        If SourceCommon.LibraryObject.Quote IsNot Nothing AndAlso SourceCommon.LibraryObject.Quote.QuoteHeader IsNot Nothing AndAlso SourceCommon.LibraryObject.Quote.QuoteHeader.QuoteHeaderXML IsNot Nothing Then
            Dim oNode As XmlNode
            Dim strValue As String
            Dim strXML As String = SourceCommon.LibraryObject.Quote.QuoteHeader.QuoteHeaderXML
            If strXML.Length > 0 Then
                Dim xmlDoc As New XmlDocument
                ' With no resolver, the XmlDocument does not fetch external DTDs or entities while
                ' loading the header.
                xmlDoc.XmlResolver = Nothing
                ' Malformed header XML raises an XmlException here, and the exception is not
                ' caught in this method.
                xmlDoc.LoadXml(strXML)
                Dim oRoot As XmlNode = xmlDoc.DocumentElement
                oNode = oRoot.SelectSingleNode(NodePathAndName)
                If oNode IsNot Nothing Then
                    strValue = oNode.Attributes("Value").Value
                    Return strValue
                End If
                oNode = Nothing
            End If
        End If
        ' An empty string is returned when the quote, the header, or its XML is missing or empty,
        ' or when the path matches no node.
        Return String.Empty
    End Function

End Class
