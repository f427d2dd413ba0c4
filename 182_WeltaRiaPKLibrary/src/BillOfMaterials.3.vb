' Derives bill-of-materials inputs for a configured unit from its question answers: a "::"-joined
' glass lookup key, a frame smart code built from database attribute lookups and answer text, and
' a stock part picked by cut length with an optional filler part. Question and group names are
' kept as string constants and read through the Window's QuestionGroups collection, mostly by
' answer BackendName. The frame smart code calls the attribute lookup for each coded segment, then
' the shared slider size encoder, and for some series the screen operating side encoder, so the
' order of the calls fixes the order of the segments. The part picker keeps the shortest stock
' length covering the cut, then adds to the passed assembly the longest filler fitting the
' leftover.
Imports System
Imports System.Math
Imports WeltaRia
Imports WeltaRia.WindowClassLibrary
Imports ZALDETIA.CommonLibrary
Imports System.Environment

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region "Questions"
    ' REFERENCE
    Private Const qgSIDELITEPANEL As String = "Sidelite Panel"
    ''' <summary>
    ''' Group names index Window.QuestionGroups; GenerateGlassLookupCode reads the sidelite panel
    ''' group instead of the door panel group for the product type IDs it lists.
    ''' </summary>
    Private Const qgDOORPANEL As String = "Door Panel"
    Private Const qgUNITTYPE As String = "Unit Type"

    ' Sidelite
    Private Const qSIDELITEGLASSFAMILY As String = "Sidelite Glass Family"
    ''' <summary>
    ''' Sidelite questions read from the sidelite panel group; size, caming and energetic answers
    ''' fill the last three segments of the glass lookup key.
    ''' </summary>
    Private Const qSIDELITEGLASSSIZE As String = "Sidelite Glass Size"
    Private Const qSIDELITEGLASSCAMING As String = "Sidelite Caming Options"
    Private Const qSIDELITEENERGETICGLASS As String = "Sidelite Energetic Glass"

    ''' <summary>
    ''' One glass-name question per family; GenerateGlassLookupCode reads only the one matching the
    ''' family answer, and the ODL name question is written inline there instead of being kept here.
    ''' </summary>
    Private Const qSIDELITEGLASSNOVATECH As String = "Sidelite Novatech Glass Name"
    Private Const qSIDELITEGLASSTRIMLITE As String = "Sidelite Trimlite Glass Name"
    Private Const qSIDELITEGLASSSPECIALTY As String = "Sidelite Specialty Glass Name"
    Private Const qSIDELITEGLASSVERRESELECT As String = "Sidelite Verre Select Glass Name"
    Private Const qSIDELITEGLASSFUSION As String = "Sidelite Fusion Glass Name"
    Private Const qSIDELITEGLASSVITREART As String = "Sidelite Vitre-Art Glass Name"

    ' Door Panel
    Private Const qDOORPANELGLASSFAMILY As String = "Door Glass Family"
    ''' <summary>
    ''' Door panel counterparts of the sidelite names, read from the door panel group.
    ''' </summary>
    Private Const qDOORPANELGLASSSIZE As String = "Glass Size"
    Private Const qDOORPANELGLASSCAMING As String = "Caming Options"

    Private Const qDOORPANELGLASSNOVATECH As String = "Novatech Glass Name"
    Private Const qDOORPANELGLASSTRIMLITE As String = "Trimlite Glass Name"
    Private Const qDOORPANELGLASSFUSION As String = "Fusion Glass Name"
    Private Const qDOORPANELGLASSSPECIALTY As String = "Specialty Glass Name"
    Private Const qDOORPANELGLASSVERRESELECT As String = "Verre Select Glass Name"
    Private Const qDOORPANELGLASSVITREART As String = "Vitre-Art Glass Name"
    Private Const qDOORPANELENERGETICGLASS As String = "Energetic Glass"

    ' FRAME
    Private Const qFRAMEExterialMaterial As String = "Exterior Frame Material"
    Private Const qFRAMEInteriorMaterial As String = "Interior Frame Material"

    ''' <summary>
    ''' Base jamb depth feeds attribute group 491, and the brickmould or nail fin answer is the
    ''' second attribute matched in group 494.
    ''' </summary>
    Private Const qFRAME__BASE_JAMB_DEPTH As String = "Base Jamb Depth"
    Private Const qFRAME__BRICKMOULD_OR_NAIL_FIN As String = "Brickmould Or Nail Fin"

#End Region

#Region "GetGlassLookup"

    ''' <summary>
    ''' Returns a key shaped Prefix::GlassName::Size::Caming::Energetic; for example a door family
    ''' of 'Trimlite Quick Ship Glass' with glass name Rain, size 22x64, caming N/A and energetic No
    ''' gives 'Trimlite Glass Quick Ship::Rain::22x64::::No'. The result is empty when the panel
    ''' group or family question is absent, when the family is not recognised, or on any exception.
    ''' </summary>
    Private Function GenerateGlassLookupCode(ByVal oW As Window) As String
        GenerateGlassLookupCode = ""

        Try
            Dim GlassFamilyLookup As String = ""
            Dim GlassSizeLookup As String = ""
            Dim GlassCamingLookup As String = ""
            Dim GlassEnergeticLookup As String = ""
            Dim GlassProductLineLookup As String = ""
            Dim GlassFamilyQuestion As String = ""

            ' NoGlass stays True for every recognised family and is cleared only by Case Else,
            ' which is what suppresses the trailing segments below.
            Dim NoGlass As Boolean = True
            Dim GlassQuestion As String = ""
            Dim Sidelite As Boolean = False

            Dim oG As QuestionGroup
            ' Product type IDs 1, 27, 29, 34 and 39 read the sidelite panel group; every other ID
            ' reads the door panel group, so a new sidelite type must be listed here or it gets
            ' the door questions.
            If oW.ProductTypeID = 1 Or oW.ProductTypeID = 27 Or _
                oW.ProductTypeID = 29 Or oW.ProductTypeID = 34 Or _
                oW.ProductTypeID = 39 Then ' Sidelite Panel
                ' get sidelite glass
                oG = oW.QuestionGroups(qgSIDELITEPANEL)
                Sidelite = True
            Else
                ' get door glass
                oG = oW.QuestionGroups(qgDOORPANEL)
                Sidelite = False
            End If

            ' sidelite
            If Sidelite Then
                ' A missing group ends the function with the empty result already assigned.
                If oG Is Nothing Then Exit Function

                If oG.Questions(qSIDELITEGLASSFAMILY) IsNot Nothing Then
                    GlassFamilyQuestion = ""
                    ' --- Fix for PKWIN-307
                    GlassFamilyQuestion = oG.Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName

                    ' Sidelite families map Quick Ship and Complete Line answers to the same
                    ' prefix; only the door branch keeps them apart.
                    Select Case GlassFamilyQuestion
                        Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                            GlassQuestion = qSIDELITEGLASSNOVATECH
                            GenerateGlassLookupCode = "Novatech Glass"
                        Case "Specialty Complete Line Glass", "Specialty Quick Ship Glass"
                            GlassQuestion = qSIDELITEGLASSSPECIALTY
                            GenerateGlassLookupCode = "Specialty Glass"
                        Case "Verre Complete Line Select", "Verre Quick Ship Select"
                            GlassQuestion = qSIDELITEGLASSVERRESELECT
                            GenerateGlassLookupCode = "Verre Select"
                        Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                            GlassQuestion = qSIDELITEGLASSTRIMLITE
                            GenerateGlassLookupCode = "Trimlite Glass"
                        Case "ODL Complete Line Glass"
                            GlassQuestion = "Sidelite ODL Glass Name"
                            GenerateGlassLookupCode = "ODL Glass"
                        Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                            GlassQuestion = qSIDELITEGLASSVITREART
                            GenerateGlassLookupCode = "Vitre-Art Glass"
                        Case "Fusion Complete Line Glass", "Fusion Quick Ship Glass"
                            GlassQuestion = qSIDELITEGLASSFUSION
                            GenerateGlassLookupCode = "Fusion Glass"
                        ' An unrecognised family yields an empty key, with no segments appended.
                        Case Else
                            NoGlass = False
                            GenerateGlassLookupCode = ""
                    End Select

                    If NoGlass Then
                        ' The glass name segment is left out entirely, not left empty, when its
                        ' question is absent, so the key then has one fewer '::' segment; it uses
                        ' CurrentAnswer.ToString while the other segments use BackendName.
                        If GlassQuestion <> "" AndAlso oG.Questions(GlassQuestion) IsNot Nothing Then '(If the question is NOT set to Quarl-E) 
                            GenerateGlassLookupCode &= "::" & oG.Questions(GlassQuestion).CurrentAnswer.ToString
                        End If
                        ' A missing size question still appends an empty segment so caming and
                        ' energetic keep their positions.
                        If oG.Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                            If oG.Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                                GenerateGlassLookupCode &= "::" & oG.Questions(qSIDELITEGLASSSIZE).CurrentAnswer.BackendName
                            Else
                                GenerateGlassLookupCode &= "::"
                            End If
                        Else
                            GenerateGlassLookupCode &= "::"
                        End If
                        If oG.Questions(qSIDELITEGLASSCAMING) IsNot Nothing Then
                            ' An N/A caming answer is written as an empty segment, the same as a
                            ' missing question.
                            If oG.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                GenerateGlassLookupCode &= "::"
                            Else
                                GenerateGlassLookupCode &= "::" & oG.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName
                            End If
                        Else
                            GenerateGlassLookupCode &= "::"
                        End If
                        If oG.Questions(qSIDELITEENERGETICGLASS) IsNot Nothing Then
                            GenerateGlassLookupCode &= "::" & oG.Questions(qSIDELITEENERGETICGLASS).CurrentAnswer.BackendName
                        Else
                            GenerateGlassLookupCode &= "::"
                        End If

                    End If
                End If
            Else


                'DoorPanel
                If oG Is Nothing Then Exit Function
                If oG.Questions(qDOORPANELGLASSFAMILY) IsNot Nothing Then
                    GlassFamilyQuestion = ""

                    ' --- Fix for PKWIN-307
                    GlassFamilyQuestion = oG.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName

                    ' Unlike the sidelite mapping, Novatech, Specialty, Verre and Trimlite add '
                    ' Quick Ship' to the prefix for quick ship answers, while Fusion and Vitre-Art
                    ' give one prefix for both and ODL is recognised only for complete line.
                    Select Case GlassFamilyQuestion
                        Case "Novatech Quick Ship Glass"
                            GlassQuestion = qDOORPANELGLASSNOVATECH
                            GenerateGlassLookupCode = "Novatech Glass Quick Ship"
                        Case "Novatech Complete Line Glass"
                            GlassQuestion = qDOORPANELGLASSNOVATECH
                            GenerateGlassLookupCode = "Novatech Glass"
                        Case "Specialty Quick Ship Glass"
                            GlassQuestion = qDOORPANELGLASSSPECIALTY
                            GenerateGlassLookupCode = "Specialty Glass Quick Ship"
                        Case "Specialty Complete Line Glass"
                            GlassQuestion = qDOORPANELGLASSSPECIALTY
                            GenerateGlassLookupCode = "Specialty Glass"
                        Case "Verre Quick Ship Select"
                            GlassQuestion = qDOORPANELGLASSVERRESELECT
                            GenerateGlassLookupCode = "Verre Select Quick Ship"
                        Case "Verre Complete Line Select"
                            GlassQuestion = qDOORPANELGLASSVERRESELECT
                            GenerateGlassLookupCode = "Verre Select"
                        Case "Trimlite Complete Line Glass"
                            GlassQuestion = qDOORPANELGLASSTRIMLITE
                            GenerateGlassLookupCode = "Trimlite Glass"
                        Case "Trimlite Quick Ship Glass"
                            GlassQuestion = qDOORPANELGLASSTRIMLITE
                            GenerateGlassLookupCode = "Trimlite Glass Quick Ship"
                        Case "Fusion Complete Line Glass", "Fusion Quick Ship Glass"
                            GlassQuestion = qDOORPANELGLASSFUSION
                            GenerateGlassLookupCode = "Fusion Glass"
                        Case "Vitre-Art Quick Ship Glass"
                            GlassQuestion = qDOORPANELGLASSVITREART
                            GenerateGlassLookupCode = "Vitre-Art Glass"
                        Case "Vitre-Art Complete Line Glass"
                            GlassQuestion = qDOORPANELGLASSVITREART
                            GenerateGlassLookupCode = "Vitre-Art Glass"
                        Case "ODL Complete Line Glass"
                            ' The ODL question name is a literal here, with no constant in the
                            ' Questions region.
                            GlassQuestion = "ODL Glass Name"
                            GenerateGlassLookupCode = "ODL Glass"
                        Case Else
                            NoGlass = False
                            GenerateGlassLookupCode = ""
                    End Select

                    If NoGlass Then
                        ' Same segment assembly as the sidelite branch, using the door panel
                        ' question names.
                        If GlassQuestion <> "" AndAlso oG.Questions(GlassQuestion) IsNot Nothing Then '(If the question is NOT set to Quarl-E) 
                            GenerateGlassLookupCode &= "::" & oG.Questions(GlassQuestion).CurrentAnswer.ToString
                        End If
                        If oG.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                            If oG.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                                GenerateGlassLookupCode &= "::" & oG.Questions(qDOORPANELGLASSSIZE).CurrentAnswer.BackendName
                            Else
                                GenerateGlassLookupCode &= "::"
                            End If
                        Else
                            GenerateGlassLookupCode &= "::"
                        End If
                        If oG.Questions(qDOORPANELGLASSCAMING) IsNot Nothing Then
                            If oG.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                GenerateGlassLookupCode &= "::"
                            Else
                                GenerateGlassLookupCode &= "::" & oG.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                            End If
                        Else
                            GenerateGlassLookupCode &= "::"
                        End If
                        If oG.Questions(qDOORPANELENERGETICGLASS) IsNot Nothing Then
                            GenerateGlassLookupCode &= "::" & oG.Questions(qDOORPANELENERGETICGLASS).CurrentAnswer.BackendName
                        Else
                            GenerateGlassLookupCode &= "::"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception discards a partly built key and returns empty.
            GenerateGlassLookupCode = ""
        End Try


    End Function

#End Region

#Region "LookUpPart"
    ''' <summary>
    ''' Picks a stock part for a cut length from rows returned by GetTrackpointPartData, where
    ''' column 1 holds the length, column 2 the part number and column 3 a filler part name. Returns
    ''' the chosen part number, or empty when MyAssembly is Nothing, no data comes back or no row
    ''' qualifies; MyAssembly may gain a filler part as a side effect.
    ''' </summary>
    Private Function GetMeThePartRightSize(ByRef MyAssembly As CommonLibrary.MultilevelBom, ByVal PartNameWithWildcard As String, ByVal cutLenght As Double, Optional ByVal ForceExactMatch As Boolean = False) As String
        GetMeThePartRightSize = ""
        If MyAssembly IsNot Nothing Then
            Dim NewCutPartNumber As String = ""
            Dim NewCutLenght As Double = 0
            Dim NewFillerPartNumber As String = ""
            Dim partdata As DataTable = GetTrackpointPartData(PartNameWithWildcard)
            If partdata IsNot Nothing Then

                For Each drow As DataRow In partdata.Rows
                    ' Lengths are parsed with Val after turning a comma into a dot, so '82,5'
                    ' reads as 82.5; rows that parse to zero, including unreadable text, are
                    ' ignored.
                    If Val(drow(1).ToString().Replace(",", ".")) <> 0 Then
                        If Not ForceExactMatch Then
                            ' Without exact matching the shortest length at or above the cut wins,
                            ' and on equal lengths the first row is kept because the comparison
                            ' below is strict; a cut of 80.5 over rows 78, 96 and 82 ends on 82.
                            If Val(drow(1).ToString().Replace(",", ".")) >= cutLenght Then
                                If NewCutLenght <> 0 Then
                                    If Val(drow(1).ToString().Replace(",", ".")) < NewCutLenght Then
                                        NewCutLenght = Val(drow(1).ToString().Replace(",", "."))
                                        NewCutPartNumber = drow(2).ToString()
                                        NewFillerPartNumber = drow(3).ToString()
                                    End If
                                Else
                                    NewCutLenght = Val(drow(1).ToString().Replace(",", "."))
                                    NewCutPartNumber = drow(2).ToString()
                                    NewFillerPartNumber = drow(3).ToString()
                                End If
                            End If
                        Else
                            ' Exact matching takes the first row whose length equals the cut and
                            ' never asks for a filler.
                            If Val(drow(1).ToString().Replace(",", ".")) = cutLenght Then
                                NewCutLenght = Val(drow(1).ToString().Replace(",", "."))
                                NewCutPartNumber = drow(2).ToString()
                                NewFillerPartNumber = ""
                                Exit For
                            End If
                        End If
                    End If
                Next
                GetMeThePartRightSize = NewCutPartNumber
                ' A filler is only sought when the chosen row named one.
                If NewCutPartNumber <> "" And NewFillerPartNumber <> "" Then
                    ' The gap between stock length and requested cut; 82 stock for an 80.5 cut
                    ' leaves 1.5.
                    Dim FillerCutLenght As Double = NewCutLenght - cutLenght
                    Dim FillerPartDatas As DataTable = GetTrackpointPartData(NewFillerPartNumber)
                    Dim NewFillerLenght As Double = 0
                    Dim NewFillerItemNumber As String = 0
                    If FillerPartDatas IsNot Nothing Then
                        For Each drow As DataRow In FillerPartDatas.Rows
                            If Val(drow(1).ToString().Replace(",", ".")) <> 0 Then
                                ' The longest filler not exceeding the gap is kept, later rows
                                ' winning ties because of >=; with filler rows 0.5, 1 and 2 and a
                                ' 1.5 gap, 1 is chosen.
                                If Val(drow(1).ToString().Replace(",", ".")) <= FillerCutLenght Then
                                    If NewFillerLenght <> 0 Then
                                        If Val(drow(1).ToString().Replace(",", ".")) >= NewFillerLenght Then
                                            NewFillerLenght = Val(drow(1).ToString().Replace(",", "."))
                                            NewFillerItemNumber = drow(2).ToString()
                                        End If
                                    Else
                                        NewFillerLenght = Val(drow(1).ToString().Replace(",", "."))
                                        NewFillerItemNumber = drow(2).ToString()
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' The positive length check decides whether a filler was found; when the stock
                    ' length equals the cut the gap is zero, no positive filler fits, and nothing
                    ' is added.
                    If NewFillerItemNumber <> "" And NewFillerLenght > 0 Then
                        ' The filler goes into the caller's assembly with -1 as the second
                        ' constructor argument.
                        MyAssembly.Parts.Add(New CommonLibrary.MultilevelBomPart(NewFillerItemNumber, -1))
                    End If
                End If
            End If
        End If
    End Function

#End Region

#Region "Smart Codes"
    ''' <summary>
    ''' Appends segments in a fixed order: a product line attribute from the series ID and product
    ''' branding, the shared slider size code, then series-specific segments. Series in the last
    ''' Case, and any series not listed, get only those first two segments. Exceptions are
    ''' swallowed, and because the result lives in the function name, whatever was appended before
    ''' the failure is returned.
    ''' </summary>
    Private Function EncodeConfigurationasSmartCode_Frame(ByVal Ow As Window) As String
        EncodeConfigurationasSmartCode_Frame = ""
        Try
            'ProductLine
            EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(449, Ow.SeriesID.ToString(), GetAnswerBackendName(Ow, qgUNITTYPE, "Product Branding"), "", "12")

            'Swing
            EncodeConfigurationasSmartCode_Frame &= CSSharedFunctions.GenerateSliderSizeSmartCode(Ow)

            Select Case Ow.SeriesID
                Case 2, 4, 5, 6, 19, 21, 22, 23, 24
                    ' A lookup string of '1' filters on the first attribute only; an unmatched
                    ' lookup contributes an empty string, so the code just gets shorter.
                    EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(488, GetAnswerBackendName(Ow, "Base Color", "Base Color"), "", "", "1") 'Interior Attr
                    ' Series 19 and 24 encode the exterior aluminum base color through group 506,
                    ' where the other series in this case encode the Garden/Door Model answer
                    ' through group 489.
                    If Ow.SeriesID = 19 Or Ow.SeriesID = 24 Then
                        EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(506, GetAnswerBackendName(Ow, "Base Color", "Exterior Aluminum Base Color"), "", "", "1") 'Exterior Attr
                    Else
                        EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(489, GetAnswerBackendName(Ow, "Garden", "Door Model"), "", "", "1") 'Frame Style
                    End If

                    ' The literal FR follows the color and style segments in both coded series
                    ' groups.
                    EncodeConfigurationasSmartCode_Frame &= "FR"

                    EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(490, GetAnswerBackendName(Ow, qgUNITTYPE, "Assembly"), "", "", "1") ' Door Assembly 
                    EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(491, GetAnswerBackendName(Ow, "Frame", qFRAME__BASE_JAMB_DEPTH), "", "", "1")

                    ' Group 494 matches on both the interior material and the brickmould or nail
                    ' fin answer.
                    EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(494, GetAnswerBackendName(Ow, "Frame", qFRAMEInteriorMaterial), GetAnswerBackendName(Ow, "Frame", qFRAME__BRICKMOULD_OR_NAIL_FIN), "", "12") ' Frame Material and Interior Dim

                    ' Standard sidelites get the ASIDELITE- prefix and return before the screen
                    ' operating side is appended.
                    If (Ow.ProductType = ProductTypes.StandardSidelite) Then
                        EncodeConfigurationasSmartCode_Frame = "ASIDELITE-" & EncodeConfigurationasSmartCode_Frame
                        Exit Function
                    End If

                    EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationasSmartCode_ScreenOperatingSide(Ow)

                Case 1, 18
                    ' Series 1 and 18 encode aluminum colors as letters, exterior first then
                    ' interior: W for white, B for brown, nothing for any other color. Exterior
                    ' White and interior Brown give WB; exterior other and interior White give
                    ' just W.
                    Dim frameintManuAlColor As String = GetAnswerBackendName(Ow, "Base Color", "Interior Aluminum Base Color")
                    Dim frameextManuAlColor As String = GetAnswerBackendName(Ow, "Base Color", "Exterior Aluminum Base Color")
                    Dim frameColor = ""
                    'This is Black default unless proven otherwise
                    If frameextManuAlColor.ToUpper.Contains("WHITE") Then
                        frameColor = frameColor & "W"
                    ElseIf frameextManuAlColor.ToUpper.Contains("BROWN") Then
                        frameColor = frameColor & "B"
                    End If
                    If frameintManuAlColor.ToUpper.Contains("WHITE") Then
                        frameColor = frameColor & "W"
                    ElseIf frameintManuAlColor.ToUpper.Contains("BROWN") Then
                        frameColor = frameColor & "B"
                    End If

                    ' Only a doubled letter is rewritten: WW becomes WH and BB becomes BR, while
                    ' WB and BW pass through unchanged.
                    EncodeConfigurationasSmartCode_Frame &= frameColor.Replace("WW", "WH").Replace("BB", "BR")

                    EncodeConfigurationasSmartCode_Frame &= "FR"
                    'Duplicated logic to encode slider panel sets structure
                    Dim SliderPanelSets As String = ""
                    SliderPanelSets = GetAnswerBackendName(Ow, qgUNITTYPE, "Slider Panel Sets").ToUpper
                    ' Matching is on upper-cased text, giving XX, X- or -X; any other answer adds
                    ' nothing.
                    Select Case SliderPanelSets
                        Case "Exterior and Interior".ToUpper
                            EncodeConfigurationasSmartCode_Frame &= "XX"
                        Case "Exterior Only".ToUpper
                            EncodeConfigurationasSmartCode_Frame &= "X-"
                        Case "Interior Only".ToUpper
                            EncodeConfigurationasSmartCode_Frame &= "-X"
                    End Select

                    ' Group 530 matches the exterior material and the assembly answer together.
                    EncodeConfigurationasSmartCode_Frame &= EncodeConfigurationAsSmartCode_LookupAttribute(530, GetAnswerBackendName(Ow, "Frame", qFRAMEExterialMaterial), GetAnswerBackendName(Ow, qgUNITTYPE, "Assembly"), "", "12") ' Exterior Jamb dimension

                    Dim thescreensideforscreenframe As String = ""
                    ' A missing screen side question leaves the text empty and adds no letter; any
                    ' exception from these lookups is handled by the outer Catch, which returns
                    ' the code built so far.
                    If Not Ow.QuestionGroups.Item("Screen").Questions.Item("Screen Side") Is Nothing Then
                        thescreensideforscreenframe = Ow.QuestionGroups.Item("Screen").Questions.Item("Screen Side").CurrentAnswerBackendName
                    End If
                    If thescreensideforscreenframe.ToUpper.Contains("LEFT") Then
                        EncodeConfigurationasSmartCode_Frame &= "L"
                    ElseIf thescreensideforscreenframe.ToUpper.Contains("RIGHT") Then
                        EncodeConfigurationasSmartCode_Frame &= "R"
                    End If

                ' These series add nothing after the slider size segment.
                Case 3, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 20

            End Select
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns one character for the screen configuration, chosen by ProductType, where letter case
    ''' is significant; product types other than 24, 25 and 26 return empty. There is no Try here,
    ''' so a failed lookup reaches the caller's handler.
    ''' </summary>
    Private Function EncodeConfigurationasSmartCode_ScreenOperatingSide(ByVal ow As Window) As String
        Dim encodedValue As String = ""
        Dim str_screenConfig As String = ""
        Dim thescreenside As String = ""
        Dim thepanelcount As String = ""
        Dim thescreeninstallation As String = ""
        ' Answers default to empty, so a missing question behaves like an answer containing none
        ' of the searched words.
        If Not ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Operating Panel (Exterior View)") Is Nothing Then
            str_screenConfig = ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Operating Panel (Exterior View)").CurrentAnswerBackendName
        End If
        If Not ow.QuestionGroups.Item("Screen").Questions.Item("Screen Side") Is Nothing Then
            thescreenside = ow.QuestionGroups.Item("Screen").Questions.Item("Screen Side").CurrentAnswerBackendName
        End If
        If Not ow.QuestionGroups.Item("Screen").Questions.Item("Screen Installation") Is Nothing Then
            thescreeninstallation = ow.QuestionGroups.Item("Screen").Questions.Item("Screen Installation").CurrentAnswerBackendName
        End If
        If Not ow.QuestionGroups.Item("Screen").Questions.Item("Screen Option") Is Nothing Then
            thepanelcount = ow.QuestionGroups.Item("Screen").Questions.Item("Screen Option").CurrentAnswerBackendName
        End If
        Select Case ow.ProductType
            Case 24 ' Single hung
                ' Tests look for 'ONE ' with a trailing space in the upper-cased screen option.
                ' One screen gives R or L by operating side, lowercase when installation contains
                ' LOOSE; any other screen option gives D for right and G for left.
                If (thepanelcount.ToUpper.Contains("ONE ")) Then
                    If thescreeninstallation.ToUpper.Contains("LOOSE") Then
                        If str_screenConfig.ToUpper.Contains("RIGHT") Then
                            encodedValue = "r"
                        Else
                            encodedValue = "l"
                        End If
                    Else
                        If str_screenConfig.ToUpper.Contains("RIGHT") Then
                            encodedValue = "R"
                        Else
                            encodedValue = "L"
                        End If
                    End If
                Else
                    If str_screenConfig.ToUpper.Contains("RIGHT") Then
                        encodedValue = "D"
                    Else
                        encodedValue = "G"
                    End If
                End If
            Case 25

                ' Type 25 starts from '-', which remains when the operating panel text matches no
                ' case or when the screen count test fails.
                encodedValue = "-"

                ' This Select compares the raw answer text exactly, case included, unlike the
                ' Contains tests elsewhere.
                Select Case str_screenConfig
                    Case "Left Operating Panel (Exterior View 3LITE)"
                        ' One screen on a left operating panel gives l when loose and g otherwise;
                        ' the right panel below gives r or d.
                        If (thepanelcount.ToUpper.Contains("ONE ")) Then
                            If thescreeninstallation.ToUpper.Contains("LOOSE") Then
                                encodedValue = "l"
                            Else
                                encodedValue = "g"
                            End If
                        End If

                    Case "Right Operating Panel (Exterior View 3LITE)"
                        If (thepanelcount.ToUpper.Contains("ONE ")) Then
                            If thescreeninstallation.ToUpper.Contains("LOOSE") Then
                                encodedValue = "r"
                            Else
                                encodedValue = "d"
                            End If
                        End If

                    Case "Left & Right Operating Panels"
                        ' Two screens give X; one screen takes l or r from the screen side and is
                        ' upper-cased unless loose. A screen side naming neither side leaves '-',
                        ' which ToUpper does not change.
                        If (thepanelcount.ToUpper.Contains("TWO ")) Then
                            ' Both "L and R"
                            encodedValue = "X"
                        ElseIf (thepanelcount.ToUpper.Contains("ONE ")) Then
                            'Either "L or R"
                            If (thescreenside.ToUpper.Contains("LEFT")) Then
                                encodedValue = "l"
                            End If
                            If (thescreenside.ToUpper.Contains("RIGHT")) Then
                                encodedValue = "r"
                            End If
                            If (Not thescreeninstallation.ToUpper.Contains("LOOSE")) Then
                                encodedValue = encodedValue.ToUpper()
                            End If
                        End If
                    ' Center panels give C for one screen and c for any other option, whatever the
                    ' installation.
                    Case "Center Panel Operating Left", "Center Panel Operating Right"
                        If (thepanelcount.ToUpper.Contains("ONE ")) Then
                            encodedValue = "C"
                        Else
                            encodedValue = "c"
                        End If
                End Select
            Case 26
                ' Type 26 only tells two screens (X) from anything else (-).
                If (thepanelcount.ToUpper.Contains("TWO ")) Then
                    encodedValue = "X"
                Else
                    encodedValue = "-"
                End If
        End Select
        Return encodedValue
    End Function

    ''' <summary>
    ''' Builds a query on the attributes table for the given group ID and returns the AttrValue
    ''' text. Each digit 1, 2 or 3 in Attributelookups adds an equality filter on attr1, attr2 or
    ''' attr3, so with '12' the Attr3 argument is ignored. Single quotes in values are doubled
    ''' before being placed in the SQL text.
    ''' </summary>
    Private Function EncodeConfigurationAsSmartCode_LookupAttribute(tableid As Integer, Attr1 As String, Attr2 As String, Attr3 As String, Optional Attributelookups As String = "123") As String
        EncodeConfigurationAsSmartCode_LookupAttribute = ""
        Dim lookupSQLStatement = ""
        lookupSQLStatement = "Select AttrValue from attributes where Groupid = " & tableid.ToString()
        If Attributelookups.Contains("1") Then
            lookupSQLStatement = lookupSQLStatement + " and attr1 = '" + Attr1.Replace("'", "''") + "'"
        End If
        If Attributelookups.Contains("2") Then
            lookupSQLStatement = lookupSQLStatement + " and attr2 = '" + Attr2.Replace("'", "''") + "'"
        End If
        If Attributelookups.Contains("3") Then
            lookupSQLStatement = lookupSQLStatement + " and attr3 = '" + Attr3.Replace("'", "''") + "'"
        End If

        ' Query failures are swallowed and leave the empty result.
        Try
            Dim dt As DataTable = Nothing
            Dim spd As DataSet = Nothing
            Dim MyAVSAPKDA As PKDataAccess = New PKDataAccess(Me)
            spd = MyAVSAPKDA.ExecuteQuery(lookupSQLStatement)
            If Not spd Is Nothing Then
                If spd.Tables.Count > 0 Then
                    dt = spd.Tables(0)
                End If
            End If
            If Not dt Is Nothing Then
                ' When several rows match, the last one read is returned; no rows leave the empty
                ' default.
                For Each dr As DataRow In dt.Rows
                    EncodeConfigurationAsSmartCode_LookupAttribute = dr(0).ToString()
                Next
            End If

        Catch ex As Exception
        End Try

    End Function

#End Region

#Region "FullSidelite Logic"
    ''' <summary>
    ''' True only for a single sidelite whose direct set option is exactly 'PVC Direct Set' and
    ''' whose Call Width answer text contains '16.', such as '16.5'; a width written as '16' with no
    ''' point, or any missing group, question or dimension, gives False.
    ''' </summary>
    Private Function IsFullSideliteWithFixedSizeDecorativeGlass(ByVal oW As Window) As Boolean
        IsFullSideliteWithFixedSizeDecorativeGlass = False
        If oW IsNot Nothing Then
            If oW.ProductType = ProductTypes.SingleSidelite AndAlso oW.QuestionGroups(qgUNITTYPE) IsNot Nothing _
                     AndAlso oW.QuestionGroups(qgUNITTYPE).Questions("Direct Set Sidelite Options") IsNot Nothing Then
                Select Case oW.QuestionGroups(qgUNITTYPE).Questions("Direct Set Sidelite Options").CurrentAnswerBackendName
                    Case "PVC Direct Set"
                        If oW.Dimensions("Call Width") IsNot Nothing AndAlso oW.Dimensions("Call Width").CurrentAnswerBackendName IsNot Nothing Then
                            If oW.Dimensions("Call Width").CurrentAnswerBackendName.Contains("16.") Then
                                IsFullSideliteWithFixedSizeDecorativeGlass = True
                            End If
                        End If
                End Select
            End If
        End If
    End Function

#End Region

End Class
