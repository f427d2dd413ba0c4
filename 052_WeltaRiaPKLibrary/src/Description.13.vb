' Builds display text for window descriptions: the call-size line, the slider required-panel lines
' with each panel's color, grille and glass details, and the panel size. Wording switches between
' English and French through TranslateTo. Answers come from the window's Dimensions and
' QuestionGroups and are cleaned up along the way, for example by dropping millimetre notes or
' stripping "Required" or "Requis" from question labels. FillAttributeDataset caches query results
' in the inherited PropertyBag hashtable, keyed on the SQL text, and reads and writes that cache
' through GetDataSet, FindProperty and AddToPropertyBag. The required-panel text is either one
' label per panel or, in PanelOnly mode, a multi-line block per panel from the full-panel builder.
Option Strict Off
Option Explicit On

Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Imports System.Runtime.InteropServices
Imports ZALDETIA.PKLibrary


Partial Public Class Description
    Inherits GeneratedScript_Description

#Region "Required Panels Constants"

#End Region


#Region "Customized Functions"

    ''' <summary>
    ''' Fills oDT with the result of strSQL, looking in PropertyBag first and running the query
    ''' through PKDataAccess only on a miss. Because oDT is ByRef, the caller's table reference is
    ''' replaced. bIsValid stays True to mean "still needs fetching" and is cleared once the cache
    ''' yields a DataTable.
    ''' </summary>
    Private Sub FillAttributeDataset(ByVal strSQL As String, ByRef oDT As DataTable)

        '--convert cur_db to a DS
        Dim bIsValid As Boolean
        bIsValid = True
        'database calls in a remote environment...need to substitute curly braces with quotes
        'so that the WCF service layer can correctly deserialize the string
        Const QUOTE As String = "'"
        Const LEFTCURLYBRACE As String = "{"
        Const RIGHTCURLYBRACE As String = "}"

        If Me.RemoteMode Then

            If strSQL.Contains(LEFTCURLYBRACE) Then
                strSQL = Replace(strSQL, LEFTCURLYBRACE, QUOTE)
            End If

            If strSQL.Contains(RIGHTCURLYBRACE) Then
                strSQL = Replace(strSQL, RIGHTCURLYBRACE, QUOTE)
            End If

        End If

        ' A missing key gives Nothing. A cached value that isn't a DataTable makes the cast throw,
        ' the exception is swallowed and the method falls through to a fresh query.
        Dim oData_Set As Object = GetDataSet(strSQL)

        Dim oDS As DataSet
        If Not IsNothing(oData_Set) Then
            Try
                oDT = CType(oData_Set, DataTable)
                bIsValid = False
            Catch ex As Exception
            End Try
        End If
        '--If a query returned an empty result set, the above cast will succeed - so don't try to retrieve again
        If bIsValid Then
            '--Wasn`t in the Property Bag Let`s fetch it and set up the Property Bag
            Dim oDA As PKDataAccess = New PKDataAccess(Me)
            ' The table is written back to the bag whether or not the query produced one. If
            ' ExecuteQuery returns Nothing or a DataSet with no tables, oDT keeps whatever the
            ' caller passed in, and that value is what gets cached under strSQL.
            If Not oDA Is Nothing Then
                'use an interface here, the implementation will
                'change based on the database technology in use
                oDS = oDA.ExecuteQuery(strSQL)

                If Not oDS Is Nothing Then
                    If oDS.Tables.Count > 0 Then
                        ' Only the first table of the DataSet is used, so any further tables
                        ' returned by the query are ignored.
                        oDT = oDS.Tables(0)
                    End If
                End If

                '--Add the Response to the PropertyBag, keyed on the strSQL
                AddToPropertyBag(PropertyBag, strSQL, oDT)
            End If
        End If


    End Sub



    'Retrieve a value from the Property Bag
    Private Function GetDataSet(ByVal Model As String) As Object
        ' Thin wrapper over FindProperty on the class-wide PropertyBag; Model is the lookup key,
        ' which in FillAttributeDataset is the SQL text.
        GetDataSet = FindProperty(PropertyBag, Model)
    End Function

    ''' <summary>
    ''' Inserts or overwrites: a key already present has its value replaced, so the last write wins,
    ''' whereas Hashtable.Add alone would throw on a duplicate key.
    ''' </summary>
    Public Sub AddToPropertyBag(ByVal APropertyBag As Hashtable, ByVal Key As Object, ByVal Value As Object)
        If APropertyBag.Contains(Key) Then
            APropertyBag.Item(Key) = Value
        Else
            APropertyBag.Add(Key, Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the bag itself is Nothing or the key is absent, as the Hashtable
    ''' indexer does for a missing key, so callers must test the result before using it.
    ''' </summary>
    Public Function FindProperty(ByVal APropertyBag As Hashtable, ByVal FindKey As Object) As Object
        Dim returnObject As Object = Nothing
        If Not IsNothing(APropertyBag) Then
            returnObject = APropertyBag.Item(FindKey)
        End If
        FindProperty = returnObject
    End Function


    ''' <summary>
    ''' Builds "width x height" call-size text from the "Call Width" and "Call Height" dimensions,
    ''' with each standard size followed by the actual frame size in brackets. A missing dimension
    ''' or answer leaves its side empty, so width alone gives "W x " and neither side gives " x ".
    ''' Frame sizes stay 0 when the frame dimensions are absent.
    ''' </summary>
    Private Function GenerateDescriptionSliderCallSize(ByVal oW As Window) As String
        Dim DescriptionCallSize As String = ""

        Dim CallWidthDescription As String = ""
        Dim CallHeightDescription As String = ""

        Dim FrameWidth As Single = 0
        Dim FrameHeight As Single = 0

        Dim HeightIsCustom As Boolean = False
        Dim WidthisCustom As Boolean = False

        If Not oW.Dimensions("Frame Width") Is Nothing Then
            FrameWidth = oW.Dimensions("Frame Width").Value
        End If

        If Not oW.Dimensions("Frame Height") Is Nothing Then
            FrameHeight = oW.Dimensions("Frame Height").Value
        End If

        'firt get call width
        If Not oW.Dimensions("Call Width") Is Nothing Then

            If Not oW.Dimensions("Call Width").CurrentAnswer Is Nothing Then
                Dim W_Answer As String = ""

                ' Width counts as custom only when the backend name, uppercased with spaces
                ' removed, equals CUSTOM exactly. A custom side shows just the frame size from
                ' ConvertDecimalToFraction with a 1/64 step plus an inch mark, with no bracketed
                ' part.
                If oW.Dimensions("Call Width").CurrentAnswerBackendName.ToUpper.Replace(" ", "") = "CUSTOM" Then
                    'We will append this type of :    2 15/16"x 3 1/2"

                    W_Answer = GeneralMath.ConvertDecimalToFraction(FrameWidth, 1 / 64) & Chr(34)
                    'The W_Answer  is calculated directly from  FrameWidth value instead of overridden value.
                    WidthisCustom = True
                Else
                    W_Answer = oW.Dimensions("Call Width").CurrentAnswer.DisplayName

                    'format the string to lose the milimeters
                    If W_Answer.Contains("(") Then
                        ' Cuts at the first "(" and also drops the character before it, which is
                        ' expected to be the space before a millimetre note; "3-0 (914 mm)"
                        ' becomes "3-0".
                        W_Answer = W_Answer.Substring(0, W_Answer.IndexOf("(") - 1)
                    End If

                    ' A dash splits feet from inches, so "3-0" becomes 3'0" with an inch mark
                    ' added, while a bare value such as "8" becomes 8' as whole feet.
                    If W_Answer.Contains("-") Then
                        W_Answer = W_Answer.Replace("-", "'") & Chr(34)
                    Else
                        W_Answer = W_Answer & "'"
                    End If

                    ' Repairs doubled marks left by the step above. A display name already ending
                    ' in an inch mark, such as 6", becomes 6"' and is cut back to 6"; one ending
                    ' in a foot mark, 8', becomes 8'' and is cut back to 8'.
                    If W_Answer.Contains("""'") Then
                        W_Answer = W_Answer.Replace("""'", """")
                    End If

                    If W_Answer.Contains("''") Then
                        W_Answer = W_Answer.Replace("''", "'")
                    End If

                    ' For this series and product type, a formatted 8'2" is shown as 8' before the
                    ' frame size is appended.
                    If oW.SeriesName = "Luma" And oW.ProductType = ProductTypes.LumaFamilyPBW Then
                        If W_Answer = "8'2""" Then
                            W_Answer = "8'"
                        End If
                    End If

                    ' Appends a space, an opening bracket, the frame width from
                    ' ConvertDecimalToFraction with a 1/64 step, an inch mark and a closing
                    ' bracket; for example, a formatted 3'0" gets its bracketed frame width after
                    ' it.
                    W_Answer = W_Answer & " [" & GeneralMath.ConvertDecimalToFraction(FrameWidth, 1 / 64) & Chr(34) & "]"


                End If
                CallWidthDescription = W_Answer

            End If
        End If

        'now get call height
        Dim H_Answer As String = ""
        If Not oW.Dimensions("Call Height") Is Nothing Then

            If Not oW.Dimensions("Call Height").CurrentAnswer Is Nothing Then
                ' Same formatting as the width, except that any backend name containing CUSTOM,
                ' even with other text around it, is treated as custom.
                If oW.Dimensions("Call Height").CurrentAnswerBackendName.ToUpper.Replace(" ", "").Contains("CUSTOM") Then
                    H_Answer = GeneralMath.ConvertDecimalToFraction(FrameHeight, 1 / 64) & Chr(34)
                    'The H_Answer  is calculated directly from  FrameHeight value instead of overridden value.
                    HeightIsCustom = True
                Else
                    H_Answer = oW.Dimensions("Call Height").CurrentAnswer.DisplayName

                    'format the string to lose the milimeters
                    If H_Answer.Contains("(") Then
                        H_Answer = H_Answer.Substring(0, H_Answer.IndexOf("(") - 1)
                    End If

                    If H_Answer.Contains("-") Then
                        H_Answer = H_Answer.Replace("-", "'") & Chr(34)
                    Else
                        H_Answer = H_Answer & "'"
                    End If

                    If H_Answer.Contains("""'") Then
                        H_Answer = H_Answer.Replace("""'", """")
                    End If

                    If H_Answer.Contains("''") Then
                        H_Answer = H_Answer.Replace("''", "'")
                    End If

                    Dim tempTest As String = ""
                    ' For the four listed series IDs, an answer of exactly 81.5 in English output
                    ' sets tempTest, which only suppresses the bracketed frame height below. The
                    ' tempTest text itself is never added to H_Answer, and in French the bracket
                    ' is kept.
                    If oW.SeriesID = SeriesIDs.InnovaLowHCorrectSeriesID1 OrElse _
                        oW.SeriesID = SeriesIDs.InnovaLowHCorrectSeriesID2 OrElse _
                        oW.SeriesID = SeriesIDs.InnovaLowHCorrectSeriesID3 OrElse _
                        oW.SeriesID = SeriesIDs.InnovaLowHCorrectSeriesID4 Then
                        If oW.Dimensions("Call Height").CurrentAnswer.FloatValue = 81.5 Then
                            If TranslateTo = DescriptionLanguage.English Then
                                tempTest = "[Discontinnued standard height]"
                            End If
                        End If
                    End If

                    If tempTest = "" Then
                        H_Answer = H_Answer & " [" & GeneralMath.ConvertDecimalToFraction(FrameHeight, 1 / 64) & Chr(34) & "]"
                    End If
                End If
                CallHeightDescription = H_Answer
            End If
        End If

        DescriptionCallSize = CallWidthDescription & " x " & CallHeightDescription


        ' One pass that turns each double space into a single one. Runs of three or more spaces
        ' are only partly reduced.
        Return DescriptionCallSize.Replace("  ", " ")

    End Function


    ''' <summary>
    ''' Get Slider Required Panel information (ex: Exterior Panels Required)
    ''' from Slider Required Panels Question Group
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Use this function only in the event that you need a single line Description.  
    ''' Use the GenerateDescription_SliderFullPanel if the desired format is multiple lines</remarks>
    Private Function GenerateDescriptionSlider_RequiredPanels(ByVal ow As Window, ByVal descriptionmode As HingeDescriptionType) As String

        ' Walks the required-panels question group and adds one entry for every visible question
        ' whose answer's backend name contains YES in any case. Entries are joined with line
        ' breaks, and nothing is added for other answers.
        Dim DescRequiredPanels As String = ""
        Dim RowPanelCount As Integer = 0

        If Not ow.QuestionGroups(System.Convert.ToString(qgREQUIREDPANELS)) Is Nothing Then
            Dim oQuestion As ParadigmPlus.Question

            For Each oQuestion In ow.QuestionGroups(qgREQUIREDPANELS).Questions
                If oQuestion.Visible Then
                    If Not oQuestion.CurrentAnswer Is Nothing Then
                        If oQuestion.CurrentAnswerBackendName.ToUpper.Contains("YES") Then
                            RowPanelCount = RowPanelCount + 1
                            If DescRequiredPanels.Length > 0 Then
                                DescRequiredPanels = DescRequiredPanels & vbNewLine
                            End If

                            'this will label the exterior shape
                            If descriptionmode = HingeDescriptionType.PanelOnly Then
                                Dim TempDesc As String = CStr(GenerateDescription_SliderFullPanel(ow, oQuestion.BackendName, oQuestion.DisplayName))
                                DescRequiredPanels = DescRequiredPanels & TempDesc
                            ElseIf TranslateTo = DescriptionLanguage.French Then
                                Dim sAnswerFrench As String = TranslateValuetoFrench_Question(oQuestion.DisplayName)
                                ' SliderPW and SliderVW keep the "(Rangée Extérieure) " part of
                                ' the label, while every other series drops it. "Requis" is then
                                ' removed, leaving any space that stood before it.
                                If ow.SeriesID = SeriesIDs.SliderPW Or ow.SeriesID = SeriesIDs.SliderVW Then
                                Else
                                    sAnswerFrench = sAnswerFrench.Replace("(Rangée Extérieure) ", "")
                                End If

                                sAnswerFrench = sAnswerFrench.Replace("Requis", "")
                                DescRequiredPanels = DescRequiredPanels & sAnswerFrench
                            Else
                                Dim sAnswer As String = oQuestion.DisplayName
                                If ow.SeriesID = SeriesIDs.SliderPW Or ow.SeriesID = SeriesIDs.SliderVW Then
                                Else
                                    sAnswer = sAnswer.Replace("(Exterior Row) ", "")
                                End If
                                ' For a label such as "(Exterior Row) Exterior Panels Required" on
                                ' a series other than PW or VW, the text becomes "Exterior Panels
                                ' " with the trailing space left in place.
                                sAnswer = sAnswer.Replace("Required", "")
                                DescRequiredPanels = DescRequiredPanels & sAnswer
                            End If


                        End If
                    End If
                End If
            Next
        End If

        Return DescRequiredPanels
    End Function

    ''' <summary>
    ''' Get full Slider panel description
    ''' </summary>
    ''' <param name="ow">The Slider window object</param>
    ''' <param name="RequiredPanelBackendName">Used to identify which type of panel
    ''' (Interior or Exterior) we`re trying to describe.
    ''' ex: Exterior Panels Required = "RequiredExteriorPanelCount"
    ''' ex: Interior Panels Required = "RequiredInteriorPanelCount"</param>
    ''' <returns>A line-break delimited string describing a specific kind of panel
    ''' for Slider</returns>
    ''' <remarks>This function is used to specifically describe an exterior or interior
    ''' Slider panel separately.  
    ''' Use GenerateDescriptionSlider_RequiredPanels() if a simple single line shape -only 
    ''' description is desired.  
    ''' Example of return:
    ''' Exterior Panel information
    ''' Painted Both Sides Stucco Embossed on 1 Side
    ''' Base Color: Classic Bronze</remarks>
    Private Function GenerateDescription_SliderFullPanel(ByVal ow As Window, ByVal RequiredPanelBackendName As String, ByVal QuestionDisplayName As String)
        ' Returns a multi-line block: the panel label, cleaned as in
        ' GenerateDescriptionSlider_RequiredPanels, then color, grille and glass lines that differ
        ' between the SliderPW/SliderVW series and all others. The return type is undeclared, so
        ' the string comes back as Object and callers convert it with CStr.
        Dim DescFullPanel As String = ""

        Try
            'First, Provide panel label from Required Panels 
            If TranslateTo = DescriptionLanguage.French Then
                Dim sAnswerFrench As String = TranslateValuetoFrench_Question(QuestionDisplayName)
                If ow.SeriesID = SeriesIDs.SliderPW Or ow.SeriesID = SeriesIDs.SliderVW Then
                Else
                    sAnswerFrench = sAnswerFrench.Replace("(Rangée Extérieure) ", "")
                End If

                sAnswerFrench = sAnswerFrench.Replace("Requis", "")
                DescFullPanel = DescFullPanel & sAnswerFrench
            Else
                Dim sAnswer As String = QuestionDisplayName
                If ow.SeriesID = SeriesIDs.SliderPW Or ow.SeriesID = SeriesIDs.SliderVW Then
                Else
                    sAnswer = sAnswer.Replace("(Exterior Row) ", "")
                End If
                sAnswer = sAnswer.Replace("Required", "")
                DescFullPanel = DescFullPanel & sAnswer
            End If

            DescFullPanel = DescFullPanel & vbNewLine

            'VSTS14294 - stucco embossed and splitter should be in the base color text
            Select Case ow.SeriesID
                Case SeriesIDs.SliderPW, SeriesIDs.SliderVW
                    'BOTH PVW and PPW - Slider PW's requirements have changed.
                    'We need to describe the panel label and glass description together for Panels with GLASS.
                    '  SPLITTER BAR - STUCCO EMBOSSED  - for each glass side.
                    'LINE 2 - COLOR AND GLASS.
                    'Line 2.A : FOR EXTERIOR ONLY - EXTERIOR GLASS COLOR IF REGULAR PAINT
                    'Line 2.B : EXT and INTERIOR SHAPE BLANK: FOR SURE
                    'Line 2.C:  RANDOM GRILLS FOR BOTH THE SIDES


                    Dim BaseColorPanel As String = ""
                    Dim GlassDescPanel As String = ""
                    Dim ColorFinishDescription As String = ""
                    Dim GrilleDesc As String = ""

                    Dim GlazingName As String = ""
                    ' A failing glazing-method lookup is swallowed and leaves GlazingName empty.
                    ' That matches no case below, so both row letters stay empty and no glass
                    ' prefix is written.
                    Try
                        GlazingName = GetCurrentAnswerBackendName(ow, qgGLASS, "Glazing Method")
                    Catch ex As Exception

                    End Try

                    Dim ShOuterRow As String = ""
                    Dim ShInnerRow As String = ""

                    'LOGIC FOR GLASS Prefixes - Controlling Hardware Glazing Method
                    Select Case GlazingName
                        Case "Thermo Exterior Single Interior"
                            ShOuterRow = "T"
                            ShInnerRow = "S"
                        Case "Thermo Exterior & Interior"
                            ShOuterRow = "T"
                            ShInnerRow = "T"
                        Case "Single Exterior & Interior"
                            ShOuterRow = "S"
                            ShInnerRow = "S"
                        Case "Exterior Set Only, Single"
                            ShOuterRow = "S"
                            ShInnerRow = ""
                        Case "Exterior Set Only, Thermo"
                            ShOuterRow = "T"
                            ShInnerRow = ""
                        Case "Interior Set Only, Thermo"
                            ShOuterRow = ""
                            ShInnerRow = "T"
                        Case "Interior Set Only, Single"
                            ShOuterRow = ""
                            ShInnerRow = "S"
                    End Select
                    GrilleDesc = GenerateDescription_GetGrilleData(ow)
                    GrilleDesc = GrilleDesc.Replace(",", "")

                    Dim ThermoParse As Boolean = False
                    Dim GlassPrefix As String = ""
                    Dim VerifyThermo As String = ""
                    ' The panel side is decided by whether RequiredPanelBackendName contains
                    ' EXTERIOR in any case. Any other name, including an empty one, is described
                    ' as the interior side.
                    If RequiredPanelBackendName.ToUpper.Contains("EXTERIOR") Then

                        BaseColorPanel = GenerateDescription_GenericSingleQuestion("Base Color", "Exterior Aluminum Base Color", ow, True)
                        ColorFinishDescription = GenerateDescription_ColorFinishBySide(ow, ColorFinishBySideMode.Exterior, SliderDescriptionType.CompleteUnit)
                        GlassDescPanel = GenerateDescription_GenericSingleQuestion(qgGLASS, "Exterior Panel Glass Type", ow, True)

                        VerifyThermo = ShOuterRow

                        ' ThermoParse False is the only state that lets the grille line print. On
                        ' the exterior side that happens only when the outer row is thermo, so
                        ' "Exterior Set Only, Single" shows no grilles.
                        If VerifyThermo = "T" Then
                            ThermoParse = False
                        Else
                            ThermoParse = True
                        End If

                        If TranslateTo = DescriptionLanguage.French Then
                            If ShOuterRow = "S" Then
                                GlassPrefix = "(Simple) "
                            ElseIf ShOuterRow = "T" Then
                                GlassPrefix = "(Thermo) "
                            End If
                        Else
                            If ShOuterRow = "S" Then
                                GlassPrefix = "(Single) "
                            ElseIf ShOuterRow = "T" Then
                                GlassPrefix = "(Thermo) "
                            End If
                        End If
                    Else
                        BaseColorPanel = GenerateDescription_GenericSingleQuestion("Base Color", "Interior Aluminum Base Color", ow, True)
                        ColorFinishDescription = GenerateDescription_ColorFinishBySide(ow, ColorFinishBySideMode.Interior, SliderDescriptionType.CompleteUnit)
                        GlassDescPanel = GenerateDescription_GenericSingleQuestion(qgGLASS, "Interior Panel Glass Type", ow, True)

                        ' The interior side checks the outer row first: any outer glass, T or S,
                        ' suppresses the interior grilles. Only when the outer row is empty, as
                        ' with "Interior Set Only, Thermo", does an inner T give ThermoParse False
                        ' and show grilles. "Thermo Exterior Single Interior" shows no grilles and
                        ' prefixes the interior glass with "(Single) ".
                        VerifyThermo = ShOuterRow

                        Select Case VerifyThermo
                            Case "T", "S"
                                ThermoParse = True
                            Case Else
                                If ShInnerRow = "T" Then
                                    ThermoParse = False
                                Else
                                    ThermoParse = True
                                End If
                        End Select
                        If TranslateTo = DescriptionLanguage.French Then
                            If ShInnerRow = "S" Then
                                GlassPrefix = "(Simple) "
                            ElseIf ShInnerRow = "T" Then
                                GlassPrefix = "(Thermo) "
                            End If
                        Else
                            If ShInnerRow = "S" Then
                                GlassPrefix = "(Single) "
                            ElseIf ShInnerRow = "T" Then
                                GlassPrefix = "(Thermo) "
                            End If
                        End If
                    End If

                    ' The grille and glass lines sit inside the base-color test, so an empty base
                    ' color also hides grilles and glass for these two series. The finish line,
                    ' prefixed "Peinturé " or "Painted ", prints on its own.
                    If TranslateTo = DescriptionLanguage.French Then
                        If ColorFinishDescription <> "" Then
                            DescFullPanel = DescFullPanel & "Peinturé " & ColorFinishDescription & vbNewLine
                        End If
                        If BaseColorPanel <> "" Then
                            ' Strips the words around the color name in the French answer, leaving
                            ' the color itself after "Couleur de base : ".
                            BaseColorPanel = BaseColorPanel.Replace("Couleur ", "")
                            BaseColorPanel = BaseColorPanel.Replace("de base de l'aluminium", "")
                            'From that we get Base Color: Classic Bronze"
                            DescFullPanel = DescFullPanel & "Couleur de base : " & BaseColorPanel & vbNewLine
                            If GrilleDesc <> "" And ThermoParse = False Then
                                DescFullPanel = DescFullPanel & "Carrelage : " & GrilleDesc & vbNewLine
                            End If
                            If GlassDescPanel <> "" Then
                                DescFullPanel = DescFullPanel & "Verre : " & GlassPrefix & GlassDescPanel & vbNewLine
                            End If
                        End If

                    Else
                        If ColorFinishDescription <> "" Then
                            DescFullPanel = DescFullPanel & "Painted " & ColorFinishDescription & vbNewLine
                        End If
                        If BaseColorPanel <> "" Then
                            ' For example, a base color answer of "Base Color X" prints as "Base
                            ' color : X".
                            BaseColorPanel = BaseColorPanel.Replace("Base Color ", "")
                            'From that we get Base Color: Classic Bronze"
                            DescFullPanel = DescFullPanel & "Base color : " & BaseColorPanel & vbNewLine
                            If GrilleDesc <> "" And ThermoParse = False Then
                                DescFullPanel = DescFullPanel & "Grills : " & GrilleDesc & vbNewLine
                            End If
                            If GlassDescPanel <> "" Then
                                DescFullPanel = DescFullPanel & "Glass : " & GlassPrefix & GlassDescPanel & vbNewLine
                            End If
                        End If
                    End If
                ' Other series take their color, finish, glass and EnergySTAR text from the
                ' generic helpers. Unlike the branch above, the finish line has no "Painted"
                ' prefix, and the grille and glass lines print whether or not a base color exists.
                Case Else
                    'ALL OTHER PANEL TYPES

                    Dim DescriptionColor As String = ""
                    Dim DescriptionGlass As String = ""
                    Dim DescriptionGlassEnergystar As String = ""
                    Dim DescriptionColorFinish As String = ""
                    Dim GrilleDesc As String = ""

                    DescriptionColor = GenerateDescription_Generic("Base Color", ow)
                    DescriptionColorFinish = GenerateDescription_ColorFinish(ow)
                    DescriptionGlass = GenerateDescription_Glass_Slider(ow)
                    DescriptionGlassEnergystar = GenerateDescription_Glass_Slider_EnergyStar(ow)

                    'special grilles for slider
                    GrilleDesc = GenerateDescription_GetGrilleData(ow)
                    GrilleDesc = GrilleDesc.Replace(",", "")

                    If TranslateTo = DescriptionLanguage.French Then
                        If DescriptionColorFinish <> "" Then
                            DescFullPanel = DescFullPanel & DescriptionColorFinish & vbNewLine
                        End If
                        If DescriptionColor <> "" Then
                            DescriptionColor = DescriptionColor.Replace("Couleur ", "")
                            DescriptionColor = DescriptionColor.Replace("de base de l'aluminium", "")
                            DescFullPanel = DescFullPanel & "Couleur de base : " & DescriptionColor & vbNewLine
                        End If
                        If GrilleDesc <> "" Then
                            DescFullPanel = DescFullPanel & "Carrelage : " & GrilleDesc & vbNewLine
                        End If
                        If DescriptionGlass <> "" Then
                            DescFullPanel = DescFullPanel & "Verre : " & DescriptionGlass & vbNewLine
                        End If
                        If DescriptionGlassEnergystar <> "" Then
                            DescFullPanel = DescFullPanel & "EnergySTAR : " & DescriptionGlassEnergystar & vbNewLine
                        End If
                    Else
                        If DescriptionColorFinish <> "" Then
                            DescFullPanel = DescFullPanel & DescriptionColorFinish & vbNewLine
                        End If

                        If DescriptionColor <> "" Then
                            DescriptionColor = DescriptionColor.Replace("Base Color ", "")
                            DescFullPanel = DescFullPanel & "Base color : " & DescriptionColor & vbNewLine
                        End If

                        If GrilleDesc <> "" Then
                            DescFullPanel = DescFullPanel & "Grills : " & GrilleDesc & vbNewLine
                        End If
                        If DescriptionGlass <> "" Then
                            DescFullPanel = DescFullPanel & "Glass : " & DescriptionGlass & vbNewLine
                        End If
                        If DescriptionGlassEnergystar <> "" Then
                            DescFullPanel = DescFullPanel & "EnergySTAR : " & DescriptionGlassEnergystar & vbNewLine
                        End If
                    End If


            End Select

        Catch ex As Exception
            ' Rethrows the same exception unchanged, so any failure in the helpers reaches the
            ' caller as if no Try were present.
            Throw
        End Try

        Return DescFullPanel
    End Function


    ''' <summary>
    ''' Panel colors for a double row slider.
    ''' </summary>
    ''' <returns>An empty string</returns>
    ''' <remarks>Not used</remarks>
    Private Function GenerateDescriptionSlider_PanelColors_DoubleRow(ByVal ow As Window, ByVal IsExterior As Boolean) As String
        Dim PanelColors As String = ""

        Return PanelColors
    End Function


    ''' <summary>
    ''' Description            Slider Panel Width and Height String
    ''' Input Value            Single search object
    ''' Return Value           Panel Width and Height String in Fractional format as requested.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GenerateDescriptionSlider_PanelDimensions(ByVal ow As Window) As String

        ' Returns W" x H" from the "Panel Width" and "Panel Height" dimensions, each converted by
        ' ConvertDecimalToFraction with a 1/64 step, even though the variables are named Frame. A
        ' missing dimension reads as 0, and either size at 0 gives an empty string, so a panel
        ' with only a width produces no text.
        Dim PanelDimensions As String = ""
        Dim FrameWidth As Single = 0
        Dim FrameHeight As Single = 0

        If Not ow.Dimensions("Panel Width") Is Nothing Then
            FrameWidth = ow.Dimensions("Panel Width").Value
        End If

        If Not ow.Dimensions("Panel Height") Is Nothing Then
            FrameHeight = ow.Dimensions("Panel Height").Value
        End If

        If FrameWidth <> 0 And FrameHeight <> 0 Then

            PanelDimensions = GeneralMath.ConvertDecimalToFraction(FrameWidth, 1 / 64) & Chr(34)
            PanelDimensions = PanelDimensions & " x " & GeneralMath.ConvertDecimalToFraction(FrameHeight, 1 / 64) & Chr(34)

        End If
        Return PanelDimensions
    End Function


#End Region

End Class
