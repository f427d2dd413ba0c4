' Works out lead time code values for a configured window from its question answers and from glass
' attribute rows in the database. One helper returns the backend name of a hidden question's
' current answer and blanks the unanswered marker. The glass routine builds a lookup code, queries
' attribute group 296 with it, and turns the value column into an integer. The paint routine runs
' only when one of two "Yes" paint answers is chosen. It then asks a per-question helper for each
' of eleven color questions and keeps the highest code, where the helper maps each answer to one
' of three lead time codes through the window.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text.RegularExpressions
Imports WeltaRia.WindowClasses

Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Returns a non-empty name only when the window, group, question and current answer all exist
    ''' and the question is hidden; a visible question always yields "".
    ''' </summary>
    Private Function GetQuestionCurrentAnswerBackendName(ByVal ow As Window, ByVal Group As String, ByVal QuestionName As String) As String
        Dim currentAnswerBEName As String = ""
        If Not ow Is Nothing Then
            If Not ow.QuestionGroups(Group) Is Nothing Then
                If Not ow.QuestionGroups(Group).Questions(QuestionName) Is Nothing Then
                    If ow.QuestionGroups(Group).Questions(QuestionName).Visible = False Then
                        If Not ow.QuestionGroups(Group).Questions(QuestionName).CurrentAnswer Is Nothing Then
                            currentAnswerBEName = ow.QuestionGroups(Group).Questions(QuestionName).CurrentAnswerBackendName
                            ' The test ignores case and spaces, so "Un answered" becomes "UN
                            ' ANSWERED", then "UNANSWERED", and is treated as no answer.
                            If currentAnswerBEName.ToUpper.Replace(" ", "") = "UNANSWERED" Then
                                currentAnswerBEName = ""
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return (currentAnswerBEName)
    End Function
    ''' <summary>
    ''' Returns 0 when the lookup code is empty, the query gives no table or rows, or the query
    ''' itself fails.
    ''' </summary>
    Private Function GetLeadTimeGlassByGlassCode(ByVal oW As Window) As Integer
        GetLeadTimeGlassByGlassCode = 0
        ' GET LEAD TIME FROM Attributes FOR GLASS BY GLASS CODE
        Dim sqlStatement As String
        Dim strGlassCodeComplete As String = GenerateGlassLookupCode(oW, False)
        If strGlassCodeComplete.Length > 0 Then
            ' Single quotes are doubled so the code sits inside the SQL literal, so a code O'X is
            ' sent as 'O''X'.
            sqlStatement = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = 296 and Attr1 = '" + strGlassCodeComplete.Replace("'", "''") + "'"
            ' Exceptions are swallowed, so a failure on a later row keeps whatever value an
            ' earlier row already set.
            Try
                Dim oDataAccess = New PKDataAccess(Me)
                Dim dt As DataTable = Nothing
                Dim ds As DataSet = Nothing

                ds = oDataAccess.ExecuteQuery(sqlStatement)
                If Not ds Is Nothing Then
                    If ds.Tables.Count > 0 Then
                        dt = ds.Tables(0)
                    End If
                End If
                If Not dt Is Nothing Then
                    ' Use the attribute value of the matching glass code row as the lead time code
                    For Each row As DataRow In dt.Rows
                        If Not row Is Nothing Then
                            ' Column 2 is attrvalue, the third column in the select list. Val
                            ' reads only the leading number, so "12abc" gives 12 and non-numeric
                            ' text gives 0. CInt then rounds, so "3.6" gives 4.
                            GetLeadTimeGlassByGlassCode = CInt(Val(row(2).ToString))
                        End If

                    Next
                End If

            Catch ex As Exception
            End Try
        End If

    End Function

    ''' <summary>
    ''' Returns 0 when the colour group or paint question is missing or paint is not chosen,
    ''' otherwise the largest code among the colour questions.
    ''' </summary>
    Private Function GetLeadTimePaint(ByVal oW As Window) As Integer

        '   Door Color/Finish:Paint
        '▪ If paint is selected, get the lead time code value for each paint color question below
        '▪ and return the highest value.
        '▪ Paint Color
        '▪ Screen Color
        '▪ Exterior Frame Paint Colors
        '▪ Exterior Frame Stopper Color
        '▪ Exterior Slab Standard Color
        '▪ Exterior Glass Moulding Paint Colors
        '▪ Exterior Post Color
        '▪ Interior Frame Paint Colors
        '▪ Interior Slab Color
        '▪ Interior Glass Moulding Paint Colors
        '▪ Interior Post Color

        GetLeadTimePaint = 0
        Dim oQGPaint As QuestionGroup
        oQGPaint = oW.QuestionGroups(qgCOLORANDFINISH)

        If Not oQGPaint Is Nothing AndAlso Not oQGPaint.Questions(qCOLORFINISHPaint) Is Nothing Then
            ' The current answer is read directly here, so the paint question must carry a
            ' CurrentAnswer whenever it exists in the group.
            Dim paintCurrAnswerBE As String = oQGPaint.Questions(qCOLORFINISHPaint).CurrentAnswer.BackendName
            Dim IsPaintOptionSelected As Boolean = False
            ' Only these two exact backend names turn paint on; any other answer, including
            ' unanswered, leaves the result at 0.
            Select Case paintCurrAnswerBE
                Case "Yes (Exterior and Interior Same)"
                    IsPaintOptionSelected = True
                Case "Yes (Exterior and Interior Different)"
                    IsPaintOptionSelected = True
            End Select

            If IsPaintOptionSelected = True Then
                Dim iPaintColor, iPaintScreenColor As Integer
                Dim iPaintForInteriorFrame, iPaintForInteriorSlab, iPaintForInteriorGlassMoulding, iPaintForInteriorPost As Integer
                Dim iPaintForExteriorFrame, iPaintForExteriorFrameStopper, iPaintForExteriorSlab, iPaintForExteriorGlassMoulding, iPaintForExteriorPost As Integer
                iPaintColor = 0
                iPaintScreenColor = 0
                iPaintForInteriorFrame = 0
                iPaintForInteriorSlab = 0
                iPaintForInteriorGlassMoulding = 0
                iPaintForInteriorPost = 0
                iPaintForExteriorFrame = 0
                iPaintForExteriorFrameStopper = 0
                iPaintForExteriorSlab = 0
                iPaintForExteriorGlassMoulding = 0
                iPaintForExteriorPost = 0

                ' Questions absent from the group give 0, so they never raise the maximum computed
                ' below.
                iPaintColor = getLeadTimePaintIndividualColor(oQGPaint, oW, qCOLORFINISHPaintColor)
                iPaintScreenColor = getLeadTimePaintIndividualColor(oQGPaint, oW, "Screen Color")
                iPaintForInteriorFrame = getLeadTimePaintIndividualColor(oQGPaint, oW, "Interior Frame Paint Colors")
                iPaintForInteriorSlab = getLeadTimePaintIndividualColor(oQGPaint, oW, "Interior Slab Color")
                iPaintForInteriorGlassMoulding = getLeadTimePaintIndividualColor(oQGPaint, oW, "Interior Glass Moulding Paint Colors")
                iPaintForInteriorPost = getLeadTimePaintIndividualColor(oQGPaint, oW, "Interior Post Color")
                iPaintForExteriorFrame = getLeadTimePaintIndividualColor(oQGPaint, oW, "Exterior Frame Paint Colors")

                iPaintForExteriorFrameStopper = getLeadTimePaintIndividualColor(oQGPaint, oW, "Exterior Frame Stopper Color")
                iPaintForExteriorSlab = getLeadTimePaintIndividualColor(oQGPaint, oW, "Exterior Slab Standard Color")
                iPaintForExteriorGlassMoulding = getLeadTimePaintIndividualColor(oQGPaint, oW, "Exterior Glass Moulding Paint Colors")
                iPaintForExteriorPost = getLeadTimePaintIndividualColor(oQGPaint, oW, "Exterior Post Color")

                ' Keep the highest lead time code value
                If iPaintScreenColor > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintScreenColor
                End If
                ' The running result starts at 0 and is only replaced by a strictly greater value,
                ' so the check order does not change the result. For example, screen 2, paint
                ' colour 5 and the rest 0 give 5.
                If iPaintColor > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintColor
                End If
                If iPaintForInteriorFrame > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForInteriorFrame
                End If
                If iPaintForInteriorGlassMoulding > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForInteriorGlassMoulding
                End If
                If iPaintForInteriorSlab > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForInteriorSlab
                End If
                If iPaintForInteriorPost > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForInteriorPost
                End If
                If iPaintForExteriorFrame > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForExteriorFrame
                End If
                If iPaintForExteriorFrameStopper > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForExteriorFrameStopper
                End If
                If iPaintForExteriorSlab > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForExteriorSlab
                End If
                If iPaintForExteriorPost > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForExteriorPost
                End If
                If iPaintForExteriorGlassMoulding > GetLeadTimePaint Then
                    GetLeadTimePaint = iPaintForExteriorGlassMoulding
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Maps one colour question to a lead time code: missing or "Unanswered" gives 0, the two
    ''' colour match answers get their own codes, and every other answer, such as any named colour,
    ''' uses the standard colour code.
    ''' </summary>
    Private Function getLeadTimePaintIndividualColor(ByVal oQGPaint As QuestionGroup, ByVal oW As Window, ByVal PaintBackendName As String) As Integer
        getLeadTimePaintIndividualColor = 0
        If Not oQGPaint.Questions(PaintBackendName) Is Nothing Then
            Dim paintColorCurrAnswerBE As String = oQGPaint.Questions(PaintBackendName).CurrentAnswer.BackendName
            ' Matching is exact and case-sensitive here, unlike the space- and case-insensitive
            ' unanswered test in GetQuestionCurrentAnswerBackendName.
            Select Case paintColorCurrAnswerBE
                Case "Unanswered"
                    Exit Function
                Case "Color match"
                    getLeadTimePaintIndividualColor = oW.GetLeadTimeCodeValue("PaintedDoorsColorMatch")
                Case "Reproduction of Color Match"
                    getLeadTimePaintIndividualColor = oW.GetLeadTimeCodeValue("PaintedDoorsColorMatchReproduction")
                Case Else
                    getLeadTimePaintIndividualColor = oW.GetLeadTimeCodeValue("PaintedDoorsStandardColor")
            End Select
        End If

    End Function

End Class
