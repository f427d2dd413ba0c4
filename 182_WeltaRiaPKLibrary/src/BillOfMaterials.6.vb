' Private helper functions on the partial BillOfMaterials class read answers, dimensions and quote
' header data from configured windows and turn them into the short strings and numbers the bill of
' materials needs. Most take a Window or AWindow and walk its question groups or dimensions with a
' null check at each level. When something is missing they return an empty string, False, -1 or a
' fallback number instead of raising. Glass size answers such as "22X36" are split on X to derive
' cut-out and moulding sizes, and shaped-glass keywords in those answers drive the PTO moulding
' codes. Two functions go outside the window: one parses the quote header XML and one queries the
' BOM_Assemblies table.
Option Strict Off
Option Explicit On
Imports WeltaRia.PKLibrary.CSSharedFunctions
Imports System.Xml
Imports ZALDETIA.PK2340.Windows.Common
Imports ZALDETIA.PK2340.Windows.Common.CUI
Imports System.Data.SqlClient

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials



    'Remember true slider must be only panel windows....
    Private Function SliderGetCallHeightShort(ByVal oW As Window) As String
        Dim sHeightWorking As String

        ' Stays empty when the window, the Call Height dimension or its answer is missing, so
        ' callers get "" rather than an exception.
        sHeightWorking = ""
        If Not oW Is Nothing Then 'just to make sure we have a product selected
            If Not oW.Dimensions.Item("Call Height") Is Nothing Then 'again, just to make sure we got this question IN OUR NEW SCRIPTS
                If Not oW.Dimensions.Item("Call Height").CurrentAnswer Is Nothing Then
                    'gets around problems where the question is in visible, or not answered
                    'and being asked every time we specify, and therfore defaulting to something
                    'may be a problem, but being worked on, so for now this code blocks these
                    'product types from producing values in the BOM history
                    sHeightWorking = oW.Dimensions.Item("Call Height").CurrentAnswer.DisplayName
                    ' Shortens the display name. With a comma, everything before the first comma
                    ' is kept and a closing parenthesis is added, so "36 (3, 0)" becomes "36 (3)".
                    ' Without a comma, only the first two characters are kept.
                    Dim found As Integer = 0
                    found = sHeightWorking.IndexOf(",")
                    ' A comma at index 0 gives found = 0, so it takes the two-character branch
                    ' below rather than producing just ")".
                    If found > 0 Then
                        sHeightWorking = sHeightWorking.Substring(0, found) + ")"
                    Else
                        sHeightWorking = Microsoft.VisualBasic.Left(sHeightWorking, 2)
                    End If

                    ' Pads a one-character result, so an answer of "5" becomes "50". This keeps
                    ' the short height at two characters.
                    If sHeightWorking.Length = 1 Then
                        sHeightWorking = sHeightWorking + "0"
                    End If
                End If
            End If
        End If
        Return sHeightWorking
    End Function

    ''' <summary>
    ''' Expects Qstring as "Group|Question". Returns the Visible flag of the first question with
    ''' that backend name inside a group with that backend name, and False when the string is
    ''' malformed, the window is Nothing or nothing matches.
    ''' </summary>
    Private Function IsQuestionVisible(ByVal Qstring As String, ByVal ow As Window) As Boolean
        Dim bRet As Boolean = False
        Dim strQ As String = ""
        Dim strG As String = ""
        Dim sSplitUp() As String
        If Qstring.Contains("|") Then
            sSplitUp = Qstring.Split("|"c)
            If sSplitUp.Length > 1 Then
                'need to strip out the | char
                strG = sSplitUp(0).Replace("|", "").ToUpper()
                strQ = sSplitUp(1).Replace("|", "").ToUpper()
            End If
        End If
        ' Both parts must be present, so a string without "|" or with an empty side returns False.
        If strG <> "" And strQ <> "" Then
            If Not ow Is Nothing Then
                For Each qg As QuestionGroup In ow.QuestionGroups
                    ' Backend names have their spaces removed before comparing, but the parsed key
                    ' does not. The caller must therefore pass the group and question names
                    ' without spaces.
                    If qg.BackendName.ToUpper().Replace(" ", "") = strG Then
                        For Each q As Question In qg.Questions
                            If q.BackendName.ToUpper().Replace(" ", "") = strQ Then
                                bRet = q.Visible
                                ' Exit For leaves only the question loop. The outer loop goes on,
                                ' so a later group with the same normalised name can overwrite
                                ' bRet.
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Reads the Call Width display value and trims double-quote characters from both ends, so 36"
    ''' becomes 36.
    ''' </summary>
    Private Function GetSlabCallWidth(ByVal oWindow As AWindow) As String

        Return GetWindowDimensionDisplayValue(New BOMLookupRoutineAttributes(oWindow), "Call Width").Trim(""""c)

    End Function

    ''' <summary>
    ''' Same as the slab version but reads the Sidelite Call Width dimension.
    ''' </summary>
    Private Function GetSideliteCallWidth(ByVal Window As AWindow) As String

        Return GetWindowDimensionDisplayValue(New BOMLookupRoutineAttributes(Window), "Sidelite Call Width").Trim(""""c)

    End Function

    ''' <summary>
    ''' Thin wrapper: strLocation is an XPath relative to the quote header's root element, and the
    ''' result is that node's Value attribute or "".
    ''' </summary>
    Private Function GetQuoteHeaderInformation(ByVal SourceCommon As VSACommon, ByVal strLocation As String) As String
        Dim strOutput As String = ""

        strOutput = GetXMLNodeInnerStringFromQuoteHeader(SourceCommon, strLocation)

        GetQuoteHeaderInformation = strOutput

    End Function

    ''' <summary>
    ''' Returns the Value attribute of the node, not its inner text. Returns "" when the quote,
    ''' header, header XML or node is missing, or when the XML string is empty.
    ''' </summary>
    Private Function GetXMLNodeInnerStringFromQuoteHeader(ByVal SourceCommon As VSACommon, ByVal NodePathAndName As String) As String
        Dim strTaxDescriptor As String
        Dim strXML As String
        Dim XMLDoc As XmlDocument
        Dim xmlnodeRoot As XmlNode
        Dim xmlnTarget As XmlNode

        If SourceCommon.LibraryObject.Quote Is Nothing Then Return ""
        If SourceCommon.LibraryObject.Quote.QuoteHeader Is Nothing Then Return ""
        If SourceCommon.LibraryObject.Quote.QuoteHeader.QuoteHeaderXML Is Nothing Then Return ""

        strXML = SourceCommon.LibraryObject.Quote.QuoteHeader.QuoteHeaderXML 'use quote header object
        If strXML.Length > 0 Then
            XMLDoc = New XmlDocument
            ' Clearing the resolver stops the XML loader from fetching external DTDs or entities
            ' referenced in the header text.
            XMLDoc.XmlResolver = Nothing
            XMLDoc.LoadXml(strXML)

            xmlnodeRoot = XMLDoc.DocumentElement


            ' SelectSingleNode returns the first match, so the path can skip intermediate elements
            ' as long as it resolves from the document element.
            xmlnTarget = xmlnodeRoot.SelectSingleNode(NodePathAndName) 'this is better because of its complexity and being able to jump past other elements not known well

            If Not xmlnTarget Is Nothing Then
                strTaxDescriptor = xmlnTarget.Attributes("Value").Value
                Return strTaxDescriptor
            End If
            xmlnTarget = Nothing
        End If

        Return ""
    End Function

    ''' <summary>
    ''' With one window in the parent common, that window is the main unit. Otherwise the last
    ''' window in collection order whose product type is a door, sidelite, sliding or hung type is
    ''' treated as the main unit, and ow must be that same object.
    ''' </summary>
    Private Function IsThisWindowTheMainUnit(ByVal ow As Window) As Boolean
        Dim bWeAreTrue As Boolean = False
        Dim oMainWindow As Window = Nothing
        If Not ow Is Nothing Then
            If Not ow.ParentCommon Is Nothing Then
                If ow.ParentCommon.Windows.Count = 1 Then
                    Return True
                Else
                    'from answer we can make an accurate determination.
                    For Each oCandidate As Window In ow.ParentCommon.Windows
                        Select Case oCandidate.ProductType
                            Case ProductTypes.DoorSidelite, ProductTypes.SLIDINGGLASSDOOR
                                oMainWindow = oCandidate
                            Case ProductTypes.SingleHung, ProductTypes.DoubleHung, ProductTypes.TripleHung
                                oMainWindow = oCandidate
                        End Select
                        If oCandidate.ProductType = ProductTypes.SquarePatioDoor Or oCandidate.ProductType = ProductTypes.EntryDoor _
                        Or oCandidate.ProductType = ProductTypes.ATDoor Or oCandidate.ProductType = ProductTypes.CustomEntryDoor Or _
                        oCandidate.ProductType = ProductTypes.MultiUnitDoor Or oCandidate.ProductType = ProductTypes.PATIODOOR Then
                            oMainWindow = oCandidate
                        End If
                    Next
                    'compare
                    If Not oMainWindow Is Nothing Then
                        If oMainWindow.Equals(ow) Then 'in this model we have a master 'LEFT' like a WS in service post and a RIGHT like add on model
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        Return bWeAreTrue
    End Function

    ''' <summary>
    ''' True when the billing address3 field of the quote header reads "SE" or "FR", compared
    ''' case-insensitively, and only while the clientInfo field is set.
    ''' </summary>
    Private Function IsClientFrench(ByVal Window As Window) As Boolean
        Dim oCommon As MIREVELCommon

        oCommon = Window.ParentCommon
        IsClientFrench = False
        Dim HeaderXMLString As String
        ' Window.ParentCommon is passed on as the common object; with Option Strict Off these
        ' assignments convert implicitly at run time.
        HeaderXMLString = GetQuoteHeaderInformation(oCommon, "Billing/BillingAddress/address3")

        If Not clientInfo Is Nothing Then
            If UCase(HeaderXMLString) = "SE" Or UCase(HeaderXMLString) = "FR" Then IsClientFrench = True
        End If

    End Function

    ''' <summary>
    ''' Scans every window of every window set and returns True on the first one whose glass size
    ''' answer names a shaped top.
    ''' </summary>
    Private Function IsGlassMouldingShaped(ByVal oCommon As MIREVELCommon) As Boolean

        For Each w As Windowset In oCommon.WindowSets

            For Each ow As AWindow In w.Windows

                If Not ow Is Nothing Then
                    Dim sizestring As String = ""
                    ' Single-and-half-hung units read the sidelite panel size. Flush single hung
                    ' units are skipped, and every other type reads the door panel size.
                    If ow.ProductType = ProductTypes.SingleAndHalfHung Then
                        Dim sideG As QuestionGroup = ow.QuestionGroups.Item(qgSIDELITEPANEL)
                        If Not sideG Is Nothing Then
                            Dim sideQ As Question = sideG.Questions.Item(qSIDELITEGLASSSIZE)
                            If Not sideQ Is Nothing Then
                                sizestring = sideQ.CurrentAnswerBackendName
                            End If
                        End If
                    ElseIf ow.ProductType <> ProductTypes.SingleAndHalfHung And ow.ProductType <> ProductTypes.FlushSinglehung Then
                        Dim doorpanelG As QuestionGroup = ow.QuestionGroups.Item(qgDOORPANEL)
                        If Not doorpanelG Is Nothing Then
                            Dim doorpanelQ As Question = doorpanelG.Questions.Item(qDOORPANELGLASSSIZE)
                            If Not doorpanelQ Is Nothing Then
                                sizestring = doorpanelQ.CurrentAnswerBackendName
                            End If
                        End If
                    End If

                    ' The test is a substring match on the upper-cased backend name, so any size
                    ' containing "ARCH" anywhere counts as shaped.
                    If sizestring.ToUpper.Contains("ROUND TOP") Then
                        Return True
                    ElseIf sizestring.ToUpper.Contains("OVAL") Then
                        Return True
                    ElseIf sizestring.ToUpper.Contains("SCROLL TOP") Then
                        Return True
                    ElseIf sizestring.ToUpper.Contains("HALF MOON") Then
                        Return True
                    ElseIf sizestring.ToUpper.Contains("CAMBER TOP") Then
                        Return True
                    ElseIf sizestring.ToUpper.Contains("ARCH") Then
                        Return True
                    End If
                End If
            Next
        Next
        'no shaped glass size found
        Return False
    End Function

    ''' <summary>
    ''' Uses the same shaped-glass test as IsGlassMouldingShaped but maps the matching window's
    ''' glass family to a PTO moulding code. It does not stop at the first hit, so the last shaped
    ''' window across all sets decides the result; "" means none was found.
    ''' </summary>
    Private Function GetGlassMouldingCodeIfPTO(ByVal oCommon As MIREVELCommon) As String

        Dim sReturn As String = ""
        For Each w As Windowset In oCommon.WindowSets

            For Each ow As AWindow In w.Windows

                If Not ow Is Nothing Then
                    Dim sizestring As String = ""
                    ' Reset for each window, so a family question is only read for a window whose
                    ' own size answer is shaped.
                    Dim bFoundSize As Boolean = False
                    If ow.ProductType = ProductTypes.SingleAndHalfHung Then
                        Dim sideG As QuestionGroup = ow.QuestionGroups.Item(qgSIDELITEPANEL)
                        If Not sideG Is Nothing Then
                            Dim sideQ As Question = sideG.Questions.Item(qSIDELITEGLASSSIZE)
                            If Not sideQ Is Nothing Then
                                sizestring = sideQ.CurrentAnswerBackendName
                                If sizestring.ToUpper.Contains("ROUND TOP") Then
                                    bFoundSize = True
                                ElseIf sizestring.ToUpper.Contains("OVAL") Then
                                    bFoundSize = True
                                ElseIf sizestring.ToUpper.Contains("SCROLL TOP") Then
                                    bFoundSize = True
                                ElseIf sizestring.ToUpper.Contains("HALF MOON") Then
                                    bFoundSize = True
                                ElseIf sizestring.ToUpper.Contains("CAMBER TOP") Then
                                    bFoundSize = True
                                ElseIf sizestring.ToUpper.Contains("ARCH") Then
                                    bFoundSize = True
                                End If
                            End If
                            If bFoundSize = True Then
                                'we need the glass family attrib
                                Dim sideF As Question = sideG.Questions.Item(qSIDELITEGLASSFAMILY)
                                If Not sideF Is Nothing Then
                                    ' The family match is case-sensitive and the first keyword
                                    ' found wins. For example, a family containing both
                                    ' "Specialty" and "Novatech" gives Novatech_PTO. Standard and
                                    ' Moulding families also map to Novatech_PTO.
                                    If sideF.CurrentAnswerBackendName.Contains("Novatech") Then
                                        sReturn = "Novatech_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Specialty") Then
                                        sReturn = "Masonite_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Verre") Then
                                        sReturn = "VerreSelect_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Trimlite") Then
                                        sReturn = "Trimlite_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Fusion") Then
                                        sReturn = "Fusion_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Vitre") Then
                                        sReturn = "VitreArt_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Standard") Then
                                        sReturn = "Novatech_PTO"
                                    ElseIf sideF.CurrentAnswerBackendName.Contains("Moulding") Then
                                        sReturn = "Novatech_PTO"
                                    End If
                                End If
                            End If
                        End If
                    ElseIf ow.ProductType <> ProductTypes.FlushSinglehung Then
                        Dim doorpanelG As QuestionGroup = ow.QuestionGroups.Item(qgDOORPANEL)
                        If Not doorpanelG Is Nothing Then
                            Dim doorpanelQ As Question = doorpanelG.Questions.Item(qDOORPANELGLASSSIZE)
                            If Not doorpanelQ Is Nothing Then
                                ' The door branch also requires a current answer before reading
                                ' its backend name; the sidelite branch does not make this check.
                                If Not doorpanelQ.CurrentAnswer Is Nothing Then
                                    sizestring = doorpanelQ.CurrentAnswerBackendName
                                    If sizestring.ToUpper.Contains("ROUND TOP") Then
                                        bFoundSize = True
                                    ElseIf sizestring.ToUpper.Contains("OVAL") Then
                                        bFoundSize = True
                                    ElseIf sizestring.ToUpper.Contains("SCROLL TOP") Then
                                        bFoundSize = True
                                    ElseIf sizestring.ToUpper.Contains("HALF MOON") Then
                                        bFoundSize = True
                                    ElseIf sizestring.ToUpper.Contains("CAMBER TOP") Then
                                        bFoundSize = True
                                    ElseIf sizestring.ToUpper.Contains("ARCH") Then
                                        bFoundSize = True
                                    End If
                                    If bFoundSize = True Then
                                        'we need the glass family attrib
                                        Dim doorF As Question = doorpanelG.Questions.Item(qDOORPANELGLASSFAMILY)
                                        If Not doorF Is Nothing Then
                                            If doorF.CurrentAnswerBackendName.Contains("Novatech") Then
                                                sReturn = "Novatech_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Specialty") Then
                                                sReturn = "Masonite_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Verre") Then
                                                sReturn = "VerreSelect_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Trimlite") Then
                                                sReturn = "Trimlite_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Fusion") Then
                                                sReturn = "Fusion_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Vitre") Then
                                                sReturn = "VitreArt_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Standard") Then
                                                sReturn = "Novatech_PTO"
                                            ElseIf doorF.CurrentAnswerBackendName.Contains("Moulding") Then
                                                sReturn = "Novatech_PTO"
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If

                End If
            Next
        Next
        'no shaped glass size found
        Return sReturn
    End Function

    ''' <summary>
    ''' Has no declared return type, so the result is an Object holding the looked-up description.
    ''' Sidelite questions are used for single-and-half-hung units and door panel questions for
    ''' everything else.
    ''' </summary>
    Private Function GetPurchaseDescriptionForAluContemporaryMoulding(ByVal ow As Window)
        Dim qgCurrent As String = ""
        Dim qSizeQuestion As String = ""
        Dim qGlassMoulding As String = ""
        Dim strDesc As String = ""
        ' An exception while reading ProductType, for example on a Nothing window, is swallowed
        ' and leaves the question names as "".
        Try
            Select Case ow.ProductType
                Case ProductTypes.SingleAndHalfHung
                    qgCurrent = qgSIDELITEPANEL
                    qSizeQuestion = qSIDELITEGLASSSIZE
                    qGlassMoulding = qSIDELITEGLASSMOULDING
                Case Else
                    qgCurrent = qgDOORPANEL
                    qSizeQuestion = qDOORPANELGLASSSIZE
                    qGlassMoulding = qDOORPANELGLASSMOULDING
            End Select
        Catch ex As Exception

        End Try

        If Not qSizeQuestion Is Nothing And Not qGlassMoulding Is Nothing Then
            Dim SizeCI As String = GetAnswerBackendName(ow, qgCurrent, qSizeQuestion)
            Dim MouldingCI As String = GetAnswerBackendName(ow, qgCurrent, qGlassMoulding)
            ' Looks up attribute "A" in table 591 for the moulding and size backend names; the
            ' lookup result is returned unchanged.
            strDesc = ow.DataAccess.LookupAttribute(MouldingCI, SizeCI, "A", 591)
        Else
            Return ""
        End If
        Return strDesc

    End Function

    ''' <summary>
    ''' Parses the text after the first X in the door panel glass size as a number, so "22X36"
    ''' returns "36". The Single is returned through an implicit string conversion.
    ''' </summary>
    Private Function GetCutOutWidth(ByVal window As AWindow) As String
        If Not window Is Nothing Then
            Dim Size As String = GetWindowQuestionCurrentStringValue(New BOMLookupRoutineAttributes(window), qgDOORPANEL, qDOORPANELGLASSSIZE)
            ' Needs a non-empty size containing an upper-case X; otherwise the result is
            ' String.Empty.
            If Not Size Is Nothing AndAlso Size.Length > 0 AndAlso Size.Contains("X") Then
                Dim Dimensions() = Size.ToUpper.Split("X"c)
                Dim ValueAsFloat As Single
                ' TryParse fails on trailing text, so "22X36 OVAL" returns String.Empty here,
                ' whereas the height variant keeps only the first word.
                If Single.TryParse(Dimensions(1), ValueAsFloat) Then
                    Return ValueAsFloat

                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Like GetCutOutWidth, but the part after the X is split on spaces first, so "22X36 OVAL"
    ''' gives "36".
    ''' </summary>
    Private Function GetCutOutHeight(ByVal window As AWindow) As String
        If Not window Is Nothing Then
            Dim Size As String = GetWindowQuestionCurrentStringValue(New BOMLookupRoutineAttributes(window), qgDOORPANEL, qDOORPANELGLASSSIZE)
            If Not Size Is Nothing AndAlso Size.Length > 0 AndAlso Size.Contains("X") Then
                Dim Dimensions() = Size.ToUpper.Split("X"c)
                Dim second As String() = Dimensions(1).Split(" "c)
                Dim ValueAsFloat As Single
                If Single.TryParse(second(0), ValueAsFloat) Then
                    Return ValueAsFloat
                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Moulding width is the cut-out value plus one, so "22X36" returns "37".
    ''' </summary>
    Private Function GetGlassMouldingWidth(ByVal window As AWindow) As String
        If Not window Is Nothing Then
            Dim Size As String = GetWindowQuestionCurrentStringValue(New BOMLookupRoutineAttributes(window), qgDOORPANEL, qDOORPANELGLASSSIZE)
            If Not Size Is Nothing AndAlso Size.Length > 0 AndAlso Size.Contains("X") Then
                Dim Dimensions() = Size.ToUpper.Split("X"c)
                Dim ValueAsFloat As Single
                If Single.TryParse(Dimensions(1), ValueAsFloat) Then
                    Return ValueAsFloat + 1.0F

                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Moulding height is the first word after the X plus one, so "22X36 OVAL" returns "37".
    ''' </summary>
    Private Function GetGlassMouldingHeight(ByVal window As AWindow) As String
        If Not window Is Nothing Then
            Dim Size As String = GetWindowQuestionCurrentStringValue(New BOMLookupRoutineAttributes(window), qgDOORPANEL, qDOORPANELGLASSSIZE)
            If Not Size Is Nothing AndAlso Size.Length > 0 AndAlso Size.Contains("X") Then
                Dim Dimensions() = Size.ToUpper.Split("X"c)
                Dim second As String() = Dimensions(1).Split(" "c)
                Dim ValueAsFloat As Single
                If Single.TryParse(second(0), ValueAsFloat) Then
                    Return ValueAsFloat + 1.0F
                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Uses four hinges when the frame height parses above 88 and three otherwise. For example, 90
    ''' gives "4" and 88 gives "3"; an unparseable height gives String.Empty.
    ''' </summary>
    Private Function GetHingeQuantity(ByVal window As AWindow) As String
        If Not window Is Nothing Then
            Dim Height As String = GetWindowDimensionValue(New BOMLookupRoutineAttributes(window), "Frame Height")
            Dim HeightAsFloat As Single
            If Single.TryParse(Height, HeightAsFloat) Then
                If HeightAsFloat > 88 Then
                    Return 4
                Else
                    Return 3
                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Picks the first positive value from Jamb Width, then Other Jamb Extension Width, then the
    ''' custom overall jamb width question.
    ''' </summary>
    Private Function GetSliderOverallJambDepth(ByVal oW As Window) As Single
        Dim fJambDepth As Single
        ' 99 comes back whenever no positive value is found. If the Jamb Width answer itself is
        ' Nothing, the later questions are never tried.
        fJambDepth = 99 'in case we cannot find this value

        If Not oW.QuestionGroups.Item("Frame") Is Nothing Then
            If Not oW.QuestionGroups.Item("Frame").Questions.Item("Jamb Width") Is Nothing Then
                If Not oW.QuestionGroups.Item("Frame").Questions.Item("Jamb Width").CurrentAnswer Is Nothing Then
                    If oW.QuestionGroups.Item("Frame").Questions.Item("Jamb Width").CurrentAnswer.FloatValue > 0 Then
                        fJambDepth = oW.QuestionGroups.Item("Frame").Questions.Item("Jamb Width").CurrentAnswer.FloatValue
                    Else
                        If Not oW.QuestionGroups.Item("Frame").Questions.Item("Other Jamb Extension Width") Is Nothing Then
                            If Not oW.QuestionGroups.Item("Frame").Questions.Item("Other Jamb Extension Width").CurrentAnswer Is Nothing Then
                                If oW.QuestionGroups.Item("Frame").Questions.Item("Other Jamb Extension Width").CurrentAnswer.FloatValue > 0 Then
                                    fJambDepth = oW.QuestionGroups.Item("Frame").Questions.Item("Other Jamb Extension Width").CurrentAnswer.FloatValue
                                Else
                                    If Not oW.QuestionGroups.Item("Frame").Questions.Item(qFRAME__CUSTOM_OVERALL_JAMB_WIDTH) Is Nothing Then
                                        If oW.QuestionGroups.Item("Frame").Questions.Item(qFRAME__CUSTOM_OVERALL_JAMB_WIDTH).CurrentFloatValue > 0 Then
                                            fJambDepth = oW.QuestionGroups.Item("Frame").Questions.Item(qFRAME__CUSTOM_OVERALL_JAMB_WIDTH).CurrentFloatValue
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return fJambDepth
    End Function

    ''' <summary>
    ''' Builds a string of L and S codes for the extension pieces. Each full 1.875 length gives an
    ''' L, and a leftover over 0.875 adds another L, otherwise an S. Capped extensions lose 0.125
    ''' first.
    ''' </summary>
    Private Function Generate_Slider_Extension_Breakdown_Code(ByVal BaseJambDepth As Single, ByVal ExtensionDepth As Single, ByVal PVCCapped As Boolean) As String

        Dim Working As String = ""
        ' Declared without a type, so under Option Strict Off it is an Object and the arithmetic
        ' below is late-bound.
        Dim ExtensionLessPVCCapping
        Dim AllLCount As String = ""
        Dim WorkingLCounter As Integer = 0

        ExtensionLessPVCCapping = ExtensionDepth
        If PVCCapped Then ExtensionLessPVCCapping -= 0.125

        WorkingLCounter = 0
        AllLCount = ""
        'this is integer math and we only will get whole numbers so.. good
        WorkingLCounter = (ExtensionLessPVCCapping - (ExtensionLessPVCCapping Mod 1.875)) \ 1.875
        If WorkingLCounter > 0 Then 'if we are over ONE jamb then.. 
            For I As Integer = 1 To WorkingLCounter 'this is an integer value so...
                Working = Working + "L"
            Next
            ' For example, 2.5 uncapped leaves 2.5 Mod 1.875 = 0.625, which is not over 0.875. The
            ' one full length gives "L" and the remainder adds "S", making "LS".
            If (ExtensionLessPVCCapping Mod 1.875) <> 0 Then 'work out short cap here
                If (ExtensionLessPVCCapping Mod 1.875) > 0.875 Then
                    Working = Working + "L"
                Else
                    Working = Working + "S"
                End If
            End If
        Else 'meaning if working Lcounter is less than 2.. is always one.. 
            ' With no full length, a single piece is chosen by size. For example, 1.0 uncapped
            ' gives "L", and 0.5 capped (0.375) gives "S".
            If (ExtensionLessPVCCapping > 0.875) Then
                Working = Working + "L"
            Else
                Working = Working + "S"
            End If
        End If

        ' AllLCount is assigned but the function returns Working.
        AllLCount = Working
        Return Working


    End Function


    ''' <summary>
    ''' Converts the overall jamb depth to a fraction string rounded to sixteenths. The 99 fallback
    ''' from GetSliderOverallJambDepth passes through unchanged.
    ''' </summary>
    Private Function Generate_Slider_Overall_Depth_Fractionnal(ByVal ow As Window) As String
        Dim fJambDepth As Single
        Dim SJambDepth As String

        fJambDepth = GetSliderOverallJambDepth(ow)
        SJambDepth = dec2frac(fJambDepth, 0.0625F)

        Return SJambDepth



    End Function

    ''' <summary>
    ''' Returns the asm_ID of the BOM_Assemblies row named AssemblyName, or -1 when no row matches
    ''' or any error occurs.
    ''' </summary>
    Private Function GetAssemblyIDByName(ByVal AssemblyName As String) As Integer
        Dim iID As Integer = -1
        Try
            Dim daPK As New PKDataAccess(LibraryObject)
            ' Single quotes in the name are doubled so the value stays a single SQL string
            ' literal, so O'Neil is sent as 'O''Neil'.
            Dim dr As SqlDataReader = daPK.ExecuteReader("SELECT asm_ID FROM BOM_Assemblies where asm_Name = '" + AssemblyName.Replace("'", "''") + "'")
            If Not dr Is Nothing Then

                ' Reads every returned row, so if several assemblies share the name, the last
                ' row's ID is returned.
                While dr.Read
                    iID = CInt(dr.GetValue(0).ToString)
                End While

                dr.Close()
            End If
            ' The reader is closed before the data access object is disposed. An exception skips
            ' both, and the Catch returns the current iID.
            daPK.Dispose()

        Catch ex As Exception
        End Try
        Return iID
    End Function

End Class
