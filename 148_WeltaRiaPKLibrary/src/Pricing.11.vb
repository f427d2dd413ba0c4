' Builds text lookup keys from a window's panel glass and grille answers, and adds a few pricing
' helpers to the partial pricing class. GenerateGlassLookupCode joins readable answer names with
' "::". GenerateGlassDiscountLookupCode builds a "|"-separated key from short codes that
' GetBomShortCode reads from the attributes table; for standard glass it also appends the grille
' segment from GenerateGrillsCode. Both key builders pick the sidelite or door panel question
' group from the product type ID, and both return an empty string on an unknown family or any
' exception. The remaining members hook customer pricing into the base copy step and test the
' quote's payment terms and available discounts.
Option Strict Off
Option Explicit On

Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.ConfigurationClass.clsConfiguration
Imports System.Data
Imports System.Data.OleDb
Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

    ''' <summary>
    ''' Returns a "::"-joined key that starts with a family label such as "Specialty Glass" or
    ''' "Specialty Glass Quick Ship", followed by the chosen glass, size, caming and energetic-glass
    ''' answers. It returns "" when the panel group is missing, the family is not recognised, or any
    ''' step throws. If the family question itself is missing, the key also stays "".
    ''' </summary>
    Private Function GenerateGlassLookupCode(ByVal oW As WeltaRia.Window, Optional ByVal OverRideForQuickship As Boolean = False) As String
        Dim qGlassNameCompositeKey As String = ""
        Try
            Dim glassFamily As String = ""
            Dim doorGlassFamily As String = ""
            Dim glassSize As String = ""
            Dim glassThickness As String = ""
            Dim caming As String = ""
            Dim value As String = ""
            Dim StandardCodeGeneration As Boolean = True
            Dim glassName As String = ""
            Dim plainGrille As String = ""
            Dim isSidePanel As Boolean = False
            Dim qgGPOPanel As QuestionGroup
            ' These five product type IDs read the sidelite panel group with the sidelite question
            ' names. Every other type reads the door panel group, so adding a sidelite product
            ' type means adding its ID here and in GenerateGlassDiscountLookupCode.
            If oW.ProductTypeID = 1 Or oW.ProductTypeID = 27 Or oW.ProductTypeID = 29 Or oW.productTypeID = 34 Or oW.productTypeID = 39 Then
                qgGPOPanel = oW.QuestionGroups(qgSIDELITEPANEL)
                isSidePanel = True
            Else
                qgGPOPanel = oW.QuestionGroups(qgDOORPANEL)
            End If

            If isSidePanel Then
                ' Only the sidelite branch returns early here. The door branch instead wraps its
                ' whole body in a null check, so both paths end with "" for a missing group.
                If qgGPOPanel Is Nothing Then Return ""

                If Not qgGPOPanel.Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
                    glassFamily = ""
                    glassFamily = qgGPOPanel.Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName
                    ' In the sidelite branch, the complete-line and quick-ship answers of a family
                    ' share one case. The " Quick Ship" suffix therefore comes only from
                    ' OverRideForQuickship, not from which of the two was chosen. For example, a
                    ' quick-ship family with no override yields the plain label.
                    Select Case glassFamily
                        Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                            glassName = qSIDELITEGLASSNOVATECH
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "Novatech Glass Quick Ship"
                            Else
                                qGlassNameCompositeKey = "Novatech Glass"
                            End If
                        Case "Specialty Complete Line Glass", "Specialty Quick Ship Glass"
                            glassName = qSIDELITEGLASSSPECIALTY
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "Specialty Glass Quick Ship"
                            Else
                                qGlassNameCompositeKey = "Specialty Glass"
                            End If
                        Case "Verre Complete Line Select", "Verre Quick Ship Select"
                            glassName = qSIDELITEGLASSVERRESELECT
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "Verre Select Quick Ship"
                            Else
                                qGlassNameCompositeKey = "Verre Select"
                            End If
                        Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                            glassName = qSIDELITEGLASSTRIMLITE
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "Trimlite Glass Quick Ship"
                            Else
                                qGlassNameCompositeKey = "Trimlite Glass"
                            End If
                        Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                            glassName = qSIDELITEGLASSVITREART
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "Vitre-Art Glass Quick Ship"
                            Else
                                qGlassNameCompositeKey = "Vitre-Art Glass"
                            End If
                        ' Unlike the cases above, this family and the next accept only the
                        ' complete-line answer. A quick-ship answer for them falls to Case Else
                        ' and produces an empty key.
                        Case "ODL Complete Line Glass"
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "ODL Glass Quick Ship"
                            Else
                                qGlassNameCompositeKey = "ODL Glass"
                            End If
                            glassName = qSIDELITEGLASSODL
                        Case "Fusion Complete Line Glass"
                            If OverRideForQuickship Then
                                qGlassNameCompositeKey = "Fusion Glass Quick Ship"
                            Else
                                qGlassNameCompositeKey = "Fusion Glass"
                            End If
                            ' The glass question name is a literal string here, not a shared
                            ' constant. Renaming that question elsewhere would silently drop the
                            ' glass segment, because the lookup below would find nothing.
                            glassName = "Sidelite Fusion Glass Name"

                        ' An unrecognised family clears the key and turns off the segment
                        ' appending below. The caller then gets "" rather than a partial key.
                        Case Else
                            StandardCodeGeneration = False
                            qGlassNameCompositeKey = ""
                    End Select
                    If StandardCodeGeneration Then
                        ' The glass segment is skipped entirely, with no empty "::" placeholder,
                        ' when its question is missing. The key then has four parts instead of
                        ' five, so positions shift for anything that splits it.
                        If Not glassName = "" Then
                            If Not qgGPOPanel.Questions(glassName) Is Nothing Then
                                ' The glass segment uses CurrentAnswer.ToString(), while size,
                                ' caming and energetic glass use BackendName. Changing either form
                                ' changes which stored keys match.
                                qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions(glassName).CurrentAnswer.ToString()
                            End If
                        End If
                        ' The size, caming and energetic-glass segments always add a "::"
                        ' separator, even when their question is absent. This keeps those trailing
                        ' positions fixed.
                        If Not qgGPOPanel.Questions(qSIDELITEGLASSSIZE) Is Nothing Then
                            If Not qgGPOPanel.Questions(qSIDELITEGLASSSIZE) Is Nothing Then
                                qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions(qSIDELITEGLASSSIZE).CurrentAnswer.BackendName
                            Else
                                qGlassNameCompositeKey &= "::"
                            End If
                        Else
                            qGlassNameCompositeKey &= "::"
                        End If
                        ' A caming answer of "N/A" becomes an empty segment. For example, glass
                        ' "G1", size "S", caming "N/A" and energetic "E" give "Specialty
                        ' Glass::G1::S::::E".
                        If Not qgGPOPanel.Questions(qSIDELITEGLASSCAMING) Is Nothing Then
                            If qgGPOPanel.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                qGlassNameCompositeKey &= "::"
                            Else
                                qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName
                            End If
                        Else
                            qGlassNameCompositeKey &= "::"
                        End If
                        ' The sidelite energetic-glass question is looked up by literal name. The
                        ' door branch uses "Energetic Glass" instead.
                        If Not qgGPOPanel.Questions("Sidelite Energetic Glass") Is Nothing Then
                            qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions("Sidelite Energetic Glass").CurrentAnswer.BackendName
                        Else
                            qGlassNameCompositeKey &= "::"
                        End If
                    End If
                End If
            Else
                If Not qgGPOPanel Is Nothing Then
                    If Not qgGPOPanel.Questions(qDOORPANELGLASSFAMILY) Is Nothing Then
                        doorGlassFamily = ""
                        doorGlassFamily = qgGPOPanel.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName

                        ' In the door branch, the complete-line and quick-ship answers have
                        ' separate cases. A quick-ship answer always gets the " Quick Ship" label,
                        ' and a complete-line answer gets it only when OverRideForQuickship is
                        ' set.
                        Select Case doorGlassFamily
                            Case "Novatech Quick Ship Glass"
                                glassName = qDOORPANELGLASSNOVATECH
                                qGlassNameCompositeKey = "Novatech Glass Quick Ship"

                            Case "Novatech Complete Line Glass"
                                glassName = qDOORPANELGLASSNOVATECH
                                qGlassNameCompositeKey = "Novatech Glass"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "Novatech Glass Quick Ship"
                                End If

                            Case "Specialty Quick Ship Glass"
                                glassName = qDOORPANELGLASSSPECIALTY
                                qGlassNameCompositeKey = "Specialty Glass Quick Ship"

                            Case "Specialty Complete Line Glass"
                                glassName = qDOORPANELGLASSSPECIALTY
                                qGlassNameCompositeKey = "Specialty Glass"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "Specialty Glass Quick Ship"
                                End If
                            Case "Verre Quick Ship Select"
                                glassName = qDOORPANELGLASSVERRESELECT
                                qGlassNameCompositeKey = "Verre Select Quick Ship"
                            Case "Verre Complete Line Select"
                                glassName = qDOORPANELGLASSVERRESELECT
                                qGlassNameCompositeKey = "Verre Select"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "Verre Select Quick Ship"
                                End If
                            Case "Trimlite Complete Line Glass"
                                glassName = qDOORPANELGLASSTRIMLITE
                                qGlassNameCompositeKey = "Trimlite Glass"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "Trimlite Glass Quick Ship"
                                End If
                            Case "Trimlite Quick Ship Glass"
                                glassName = qDOORPANELGLASSTRIMLITE
                                qGlassNameCompositeKey = "Trimlite Glass Quick Ship"
                            Case "Vitre-Art Quick Ship Glass"
                                glassName = qDOORPANELGLASSVITREART
                                qGlassNameCompositeKey = "Vitre-Art Glass Quick Ship"
                            Case "Vitre-Art Complete Line Glass"
                                glassName = qDOORPANELGLASSVITREART
                                qGlassNameCompositeKey = "Vitre-Art Glass"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "Vitre-Art Glass Quick Ship"
                                End If
                            Case "ODL Complete Line Glass"
                                glassName = qDOORPANELGLASSODL
                                qGlassNameCompositeKey = "ODL Glass"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "ODL Glass Quick Ship"
                                End If
                            ' This family has no quick-ship case in the door branch, so a
                            ' quick-ship answer for it falls to Case Else and yields "".
                            Case "Fusion Complete Line Glass"
                                glassName = "Fusion Glass Name"

                                qGlassNameCompositeKey = "Fusion Glass"
                                If OverRideForQuickship Then
                                    qGlassNameCompositeKey = "Fusion Glass Quick Ship"
                                End If
                            Case Else
                                StandardCodeGeneration = False
                                qGlassNameCompositeKey = ""
                        End Select
                        ' Segment building mirrors the sidelite branch but uses the door question
                        ' names. The energetic-glass question here is "Energetic Glass".
                        If StandardCodeGeneration Then
                            If Not glassName = "" Then
                                If Not qgGPOPanel.Questions(glassName) Is Nothing Then
                                    qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions(glassName).CurrentAnswer.ToString()
                                End If
                            End If
                            If Not qgGPOPanel.Questions(qDOORPANELGLASSSIZE) Is Nothing Then
                                If Not qgGPOPanel.Questions(qDOORPANELGLASSSIZE) Is Nothing Then
                                    qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions(qDOORPANELGLASSSIZE).CurrentAnswer.BackendName
                                Else
                                    qGlassNameCompositeKey &= "::"
                                End If
                            Else
                                qGlassNameCompositeKey &= "::"
                            End If
                            If Not qgGPOPanel.Questions(qDOORPANELGLASSCAMING) Is Nothing Then
                                If qgGPOPanel.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                    qGlassNameCompositeKey &= "::"
                                Else
                                    qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                                End If
                            Else
                                qGlassNameCompositeKey &= "::"
                            End If
                            If Not qgGPOPanel.Questions("Energetic Glass") Is Nothing Then
                                qGlassNameCompositeKey &= "::" & qgGPOPanel.Questions("Energetic Glass").CurrentAnswer.BackendName
                            Else
                                qGlassNameCompositeKey &= "::"
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as a missing CurrentAnswer on a present question, discards the
            ' partial key. The method then returns "".
            qGlassNameCompositeKey = ""
        End Try
        Return qGlassNameCompositeKey
    End Function

    ''' <summary>
    ''' Returns "G#" plus the short code for the grille application, "#", and the short code for the
    ''' grille pattern. It returns "" when either grille object is missing or both codes are "N" in
    ''' any case. For example, codes "A" and "P" give "G#A#P".
    ''' </summary>
    Private Function GenerateGrillsCode(ByVal ow As Window) As String
        'needs bom table numbers 
        Dim GrilleCode As String = ""

        ' Both operands are evaluated because this uses And, not AndAlso. That is harmless here
        ' since each side is only an Is Nothing test.
        If Not ow.Grillepattern Is Nothing And Not ow.Grilleapp Is Nothing Then
            Dim PGrille As String = ""
            Dim PlainGrill As String = ""
            PGrille = Me.GetBomShortCode(ow.Grilleapp.GAI.ToString, "362")
            PlainGrill = Me.GetBomShortCode(ow.Grillepattern.GPI.ToString, "140")

            ' Only a double "N" suppresses the code. An empty lookup result is not treated as "N",
            ' so an application code "" with pattern "N" still gives "G##N".
            If PGrille.ToUpper = "N" And PlainGrill.ToUpper = "N" Then
                GrilleCode = ""
            Else
                GrilleCode = "G" & "#" & PGrille & "#" & PlainGrill
            End If
        Else
            GrilleCode = ""
        End If
        Return GrilleCode
    End Function

    ''' <summary>
    ''' Builds the "|"-separated discount key. Non-standard glass gives
    ''' "LD|&lt;family&gt;|&lt;glass&gt;|&lt;size&gt;|&lt;caming&gt;|&lt;Y or N or []&gt;". Standard
    ''' glass gives "LD|Z|&lt;method&gt;|&lt;type&gt;|&lt;strength letter&gt;|&lt;Y or N or
    ''' U&gt;|&lt;size&gt;" plus an optional grille code. Segments are short codes from
    ''' GetBomShortCode, and it returns "" on an unknown family or any exception.
    ''' </summary>
    Private Function GenerateGlassDiscountLookupCode(ByVal oW As WeltaRia.Window) As String
        ' Every non-empty result begins with this prefix. The standard-glass cases rebuild it
        ' explicitly when they replace the family segment with "Z".
        Dim qGlassNameCompositeKey As String = "LD|"
        Try
            Dim glassFamily As String = ""
            Dim glassNameBOM As String = ""
            Dim doorGlassFamily As String = ""
            Dim glassSize As String = ""
            Dim glassThickness As String = ""
            Dim caming As String = ""
            Dim useNA As Boolean = False
            Dim value As String = ""
            Dim StandardCodeGeneration As Boolean = True
            Dim glassName As String = ""
            Dim plainGrille As String = ""
            Dim isSidePanel As Boolean = False
            Dim qgGPOPanel As QuestionGroup
            ' These are the same five product type IDs as in GenerateGlassLookupCode, and they
            ' select the sidelite question group.
            If oW.ProductTypeID = 1 Or oW.ProductTypeID = 27 Or oW.ProductTypeID = 29 Or oW.productTypeID = 34 Or oW.productTypeID = 39 Then
                qgGPOPanel = oW.QuestionGroups(qgSIDELITEPANEL)
                isSidePanel = True
            Else
                qgGPOPanel = oW.QuestionGroups(qgDOORPANEL)
            End If

            If isSidePanel Then
                If qgGPOPanel Is Nothing Then Return ""

                If Not qgGPOPanel.Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
                    glassFamily = ""
                    glassNameBOM = ""
                    glassFamily = qgGPOPanel.Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName
                    ' The family short code is appended before the Select so every known family
                    ' gets it. The standard case then overwrites the whole key, and an unknown
                    ' family clears it. A family with no row in the table leaves an empty segment,
                    ' as in "LD||".
                    qGlassNameCompositeKey &= Me.GetBomShortCode(glassFamily, "332") & "|"
                    Select Case glassFamily
                        ' Standard glass swaps the family code for the fixed "Z". It sets useNA,
                        ' which switches the later steps to the glazing, strength and grille
                        ' segments instead of the glass-name and caming ones.
                        Case "Standard Complete Line", "Standard Quick Ship"
                            qGlassNameCompositeKey = "LD|" & "Z" & "|"
                            useNA = True
                            glassNameBOM = ""
                        Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                            glassName = qSIDELITEGLASSNOVATECH
                            glassNameBOM = "343"
                        Case "Specialty Complete Line Glass", "Specialty Quick Ship Glass"
                            glassName = qSIDELITEGLASSSPECIALTY
                            glassNameBOM = "345"
                        Case "Verre Complete Line Select", "Verre Quick Ship Select"
                            glassName = qSIDELITEGLASSVERRESELECT
                            glassNameBOM = "350"
                        Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                            glassName = qSIDELITEGLASSTRIMLITE
                            glassNameBOM = "347"
                        Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                            glassName = qSIDELITEGLASSVITREART
                            glassNameBOM = "352"
                        ' This Select lists fewer families than GenerateGlassLookupCode. Families
                        ' handled there but not here produce "" from this method.
                        Case Else
                            StandardCodeGeneration = False
                            qGlassNameCompositeKey = ""
                    End Select
                    If StandardCodeGeneration Then
                        ' For non-standard glass, the glass segment is appended only when both a
                        ' question name and a table number were set and the question exists.
                        ' Otherwise the segment is skipped without a placeholder.
                        If Not useNA Then
                            If Not glassName = "" And Not glassNameBOM = "" Then
                                If Not qgGPOPanel.Questions(glassName) Is Nothing Then
                                    Dim GlassCodeGeneration As String = ""
                                    GlassCodeGeneration = Me.GetBomShortCode(qgGPOPanel.Questions(glassName).CurrentAnswer.ToString(), glassNameBOM)
                                    qGlassNameCompositeKey &= GlassCodeGeneration & "|"
                                End If
                            End If
                        Else

                            ' Each standard-glass segment is appended with its own trailing "|"
                            ' and only if its question and answer exist. A missing question
                            ' therefore shortens the key rather than leaving an empty slot.
                            If Not qgGPOPanel.Questions("Sidelite Standard Glazing Method") Is Nothing Then
                                If Not qgGPOPanel.Questions("Sidelite Standard Glazing Method").CurrentAnswer Is Nothing Then
                                    qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions("Sidelite Standard Glazing Method").CurrentAnswer.BackendName, "388") & "|"
                                End If
                            End If
                            If Not qgGPOPanel.Questions("Sidelite Standard Glazing Type") Is Nothing Then
                                If Not qgGPOPanel.Questions("Sidelite Standard Glazing Type").CurrentAnswer Is Nothing Then
                                    qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions("Sidelite Standard Glazing Type").CurrentAnswer.BackendName, "360") & "|"
                                End If
                            End If
                            If Not qgGPOPanel.Questions("Sidelite Standard Glass Strength") Is Nothing Then
                                If Not qgGPOPanel.Questions("Sidelite Standard Glass Strength").CurrentAnswer Is Nothing Then
                                    Dim strengthae As String = qgGPOPanel.Questions("Sidelite Standard Glass Strength").CurrentAnswer.BackendName
                                    ' Only the first character of the strength answer is kept,
                                    ' upper-cased. For example, "tempered" gives "T|", and an
                                    ' empty answer gives "U|".
                                    If strengthae.Length >= 1 Then
                                        qGlassNameCompositeKey &= strengthae.Substring(0, 1).ToUpper & "|"
                                    Else
                                        qGlassNameCompositeKey &= "U|"
                                    End If
                                End If
                            End If

                            ' In the standard path, a missing energetic-glass question yields
                            ' "U|". Any answer other than exactly "Low E/Argon" yields "N|".
                            If Not qgGPOPanel.Questions("Sidelite Energetic Glass") Is Nothing Then
                                Dim energeticGlass As String = qgGPOPanel.Questions("Sidelite Energetic Glass").CurrentAnswer.ToString()
                                If energeticGlass = "Low E/Argon" Then
                                    qGlassNameCompositeKey &= "Y|"
                                Else
                                    qGlassNameCompositeKey &= "N|"
                                End If
                            Else
                                qGlassNameCompositeKey &= "U|"
                            End If
                        End If
                        ' The size segment has no trailing "|". The caming step below adds one for
                        ' non-standard glass, and the grille step adds one only when a grille code
                        ' follows. A standard key without grilles therefore ends in the size code
                        ' or "NONE".
                        If Not qgGPOPanel.Questions(qSIDELITEGLASSSIZE) Is Nothing Then
                            If Not qgGPOPanel.Questions(qSIDELITEGLASSSIZE).CurrentAnswer Is Nothing Then
                                qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions(qSIDELITEGLASSSIZE).CurrentAnswer.BackendName, "386")
                            Else
                                qGlassNameCompositeKey &= "NONE"
                            End If
                        Else
                            qGlassNameCompositeKey &= "NONE"
                        End If
                        If Not useNA Then
                            ' This separator check avoids a doubled "|" before the caming segment.
                            If Not qGlassNameCompositeKey.EndsWith("|") Then
                                qGlassNameCompositeKey &= "|"
                            End If
                            ' Caming becomes "N/A" when the answer is "N/A", the looked-up short
                            ' code otherwise, and "NON" when the question is missing.
                            If Not qgGPOPanel.Questions(qSIDELITEGLASSCAMING) Is Nothing Then
                                If qgGPOPanel.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                    qGlassNameCompositeKey &= "N/A"
                                Else
                                    qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName, "354")
                                End If
                            Else
                                qGlassNameCompositeKey &= "NON"
                            End If
                            ' In the non-standard path the energetic flag is the last segment and
                            ' has a leading "|". A missing question here gives "[]", not the "U"
                            ' used in the standard path.
                            If Not qgGPOPanel.Questions("Sidelite Energetic Glass") Is Nothing Then
                                Dim energeticGlass As String = qgGPOPanel.Questions("Sidelite Energetic Glass").CurrentAnswer.ToString()
                                If energeticGlass = "Low E/Argon" Then
                                    qGlassNameCompositeKey &= "|" & "Y"
                                Else
                                    qGlassNameCompositeKey &= "|" & "N"
                                End If
                            Else
                                qGlassNameCompositeKey &= "|" & "[]"
                            End If
                        End If
                        ' Only standard glass carries grille information. For example,
                        ' "LD|Z|M|T|T|Y|S" becomes "LD|Z|M|T|T|Y|S|G#A#P" when GenerateGrillsCode
                        ' returns "G#A#P".
                        If useNA Then
                            Dim strGrillCode As String = ""
                            strGrillCode = Me.GenerateGrillsCode(oW)
                            If strGrillCode <> "" Then
                                If Not qGlassNameCompositeKey.EndsWith("|") Then
                                    qGlassNameCompositeKey &= "|"
                                End If
                                qGlassNameCompositeKey &= strGrillCode
                            End If
                        End If
                    End If
                End If
            Else
                ' The door branch follows the same layout as the sidelite branch but uses door
                ' question names and its own table numbers for each lookup.
                If Not qgGPOPanel Is Nothing Then
                    If Not qgGPOPanel.Questions(qDOORPANELGLASSFAMILY) Is Nothing Then
                        Dim doorGlassNameBom As String = ""
                        doorGlassFamily = ""
                        doorGlassFamily = qgGPOPanel.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName
                        ' As in the sidelite branch, the family code is appended first and then
                        ' overwritten by the standard case or cleared by Case Else.
                        qGlassNameCompositeKey &= Me.GetBomShortCode(doorGlassFamily, "331") & "|"
                        Select Case doorGlassFamily
                            Case "Standard Complete Line", "Standard Quick Ship"
                                qGlassNameCompositeKey = "LD|" & "Z" & "|"
                                useNA = True
                            Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                                glassName = qDOORPANELGLASSNOVATECH
                                doorGlassNameBom = "335"
                            Case "Specialty Quick Ship Glass", "Specialty Complete Line Glass"
                                glassName = qDOORPANELGLASSSPECIALTY
                                doorGlassNameBom = "344"
                            Case "Verre Quick Ship Select", "Verre Complete Line Select"
                                glassName = qDOORPANELGLASSVERRESELECT
                                doorGlassNameBom = "349"
                            Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                                glassName = qDOORPANELGLASSTRIMLITE
                                doorGlassNameBom = "346"
                            Case "Vitre-Art Quick Ship Glass", "Vitre-Art Complete Line Glass"
                                glassName = qDOORPANELGLASSVITREART
                                doorGlassNameBom = "351"
                            Case Else
                                StandardCodeGeneration = False
                                qGlassNameCompositeKey = ""
                        End Select
                        If StandardCodeGeneration Then
                            If Not useNA Then
                                ' This path does not check that the glass question exists before
                                ' reading its answer. A missing question throws, and the Catch
                                ' below turns the whole result into "".
                                If Not glassName = "" And Not doorGlassNameBom = "" Then
                                    Dim DoorGlassCodeGeneration As String = ""
                                    DoorGlassCodeGeneration = Me.GetBomShortCode(qgGPOPanel.Questions(glassName).CurrentAnswer.ToString(), doorGlassNameBom)
                                    qGlassNameCompositeKey &= DoorGlassCodeGeneration & "|"
                                End If

                            Else

                                ' The door standard-glass question names drop the "Sidelite "
                                ' prefix used in the sidelite branch. Otherwise the segment order
                                ' and fallbacks are the same.
                                If Not qgGPOPanel.Questions("Standard Glazing Method") Is Nothing Then
                                    If Not qgGPOPanel.Questions("Standard Glazing Method").CurrentAnswer Is Nothing Then
                                        qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions("Standard Glazing Method").CurrentAnswer.BackendName, "387") & "|"
                                    End If
                                End If
                                If Not qgGPOPanel.Questions("Standard Glazing Type") Is Nothing Then
                                    If Not qgGPOPanel.Questions("Standard Glazing Type").CurrentAnswer Is Nothing Then
                                        qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions("Standard Glazing Type").CurrentAnswer.BackendName, "359") & "|"
                                    End If
                                End If

                                If Not qgGPOPanel.Questions("Standard Glass Strength") Is Nothing Then
                                    If Not qgGPOPanel.Questions("Standard Glass Strength").CurrentAnswer Is Nothing Then
                                        Dim strengthae As String = qgGPOPanel.Questions("Standard Glass Strength").CurrentAnswer.BackendName
                                        If strengthae.Length >= 1 Then
                                            qGlassNameCompositeKey &= strengthae.Substring(0, 1).ToUpper & "|"
                                        Else
                                            qGlassNameCompositeKey &= "U|"
                                        End If

                                    End If
                                End If

                                If Not qgGPOPanel.Questions("Energetic Glass") Is Nothing Then
                                    Dim energeticGlass As String = qgGPOPanel.Questions("Energetic Glass").CurrentAnswer.ToString()
                                    If energeticGlass = "Low E/Argon" Then
                                        qGlassNameCompositeKey &= "Y|"
                                    Else
                                        qGlassNameCompositeKey &= "N|"
                                    End If
                                Else
                                    qGlassNameCompositeKey &= "U|"
                                End If
                            End If
                            ' The size segment again has no trailing "|". The steps that follow
                            ' decide whether a separator is added.
                            If Not qgGPOPanel.Questions(qDOORPANELGLASSSIZE) Is Nothing Then
                                If Not qgGPOPanel.Questions(qDOORPANELGLASSSIZE).CurrentAnswer Is Nothing Then
                                    qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions(qDOORPANELGLASSSIZE).CurrentAnswer.BackendName, "385")
                                Else
                                    qGlassNameCompositeKey &= "NONE"
                                End If
                            Else
                                qGlassNameCompositeKey &= "NONE"
                            End If
                            ' The caming and energetic-glass segments are added only for
                            ' non-standard door glass, with the same "N/A", "NON" and "[]"
                            ' fallbacks as the sidelite branch.
                            If Not useNA Then
                                If Not qGlassNameCompositeKey.EndsWith("|") Then
                                    qGlassNameCompositeKey &= "|"
                                End If
                                If Not qgGPOPanel.Questions(qDOORPANELGLASSCAMING) Is Nothing Then
                                    If qgGPOPanel.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                        qGlassNameCompositeKey &= "N/A"
                                    Else
                                        qGlassNameCompositeKey &= Me.GetBomShortCode(qgGPOPanel.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName, "353")
                                    End If
                                Else
                                    qGlassNameCompositeKey &= "NON"
                                End If
                                If Not qgGPOPanel.Questions("Energetic Glass") Is Nothing Then
                                    Dim energeticGlass As String = qgGPOPanel.Questions("Energetic Glass").CurrentAnswer.ToString()
                                    If energeticGlass = "Low E/Argon" Then
                                        qGlassNameCompositeKey &= "|" & "Y"
                                    Else
                                        qGlassNameCompositeKey &= "|" & "N"
                                    End If
                                Else
                                    qGlassNameCompositeKey &= "|" & "[]"
                                End If
                            End If
                            ' The grille code is appended only for standard door glass, after
                            ' making sure a "|" separates it from the size segment.
                            If useNA Then
                                Dim strGrillCode As String = ""
                                strGrillCode = Me.GenerateGrillsCode(oW)
                                If strGrillCode <> "" Then
                                    If Not qGlassNameCompositeKey.EndsWith("|") Then
                                        qGlassNameCompositeKey &= "|"
                                    End If
                                    qGlassNameCompositeKey &= strGrillCode
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as a missing CurrentAnswer, discards the partial key. The method
            ' then returns "" instead of a malformed lookup value.
            qGlassNameCompositeKey = ""
        End Try
        Return qGlassNameCompositeKey
    End Function

    ''' <summary>
    ''' Reads attrvalue from the attributes table for the given attr1 value and group ID. It returns
    ''' "" when there are no rows, no table, or any exception. Because the loop overwrites the
    ''' result on each row, several matching rows give the last row's value.
    ''' </summary>
    Private Function GetBomShortCode(ByVal BackendName As String, ByVal tableNumber As String) As String
        Dim shortCode As String = ""
        ' Single quotes in the name are doubled so that names containing an apostrophe still form
        ' a valid SQL string literal. The group ID is inserted unquoted, so it must be numeric
        ' text such as "332".
        Dim SqlString As String = "Select attrvalue from attributes where attr1 = '" & BackendName.Replace("'", "''") & "' and groupID = " & tableNumber
        Try
            Dim pda As New PKDataAccess(Me)
            Dim DataTb As DataTable = Nothing
            ' PKDataAccess is created with this pricing object, and only the first table of the
            ' returned DataSet is read.
            Dim DataSets As DataSet = pda.ExecuteQuery(SqlString)
            If Not DataSets Is Nothing AndAlso DataSets.Tables.Count > 0 Then
                DataTb = DataSets.Tables(0)
            End If
            If Not DataTb Is Nothing Then
                ' No ordering is requested in the query, so with several matching rows the value
                ' kept depends on the order in which the database returns them.
                For Each Row As DataRow In DataTb.Rows
                    shortCode = Row.Item(0).ToString
                Next
            End If
        Catch ex As Exception

        End Try
        ' Exceptions from the query are swallowed by the empty Catch, so callers cannot tell a
        ' failed lookup from a missing attribute.
        Return shortCode
    End Function

    ''' <summary>
    ''' Runs the customer's non-dimensional pricing first, so whatever it changes is in place before
    ''' the base implementation copies price mods to the common object.
    ''' </summary>
    Protected Overrides Sub CopyPriceModsToCommon()
        Call CustomerNonDimensionalPricing()
        MyBase.CopyPriceModsToCommon()
    End Sub

    ''' <summary>
    ''' Returns True when the quote's payment terms contain any of the three listed term strings.
    ''' The match is case-sensitive and uses substring matching, so longer terms that include one of
    ''' these texts also match.
    ''' </summary>
    Public Function HasBookingTerms(ByVal oCommon As VSACommon) As Boolean
        Dim ReturnBool As Boolean = False
        ' The sales terms in the quote header XML are only a fallback. The library quote's
        ' PayTermsCode replaces them whenever it is not Nothing.
        Dim TotalOrderTerms As String = CommonConstants.GetXMLNodeInnerStringFromQuoteHeader(oCommon, "QuoteHeaderData/QuoteHeader/salesterms")
        If Not oCommon.LibraryObject.Quote.PayTermsCode Is Nothing Then
            TotalOrderTerms = oCommon.LibraryObject.Quote.PayTermsCode.ToString
        End If

        If TotalOrderTerms.Contains("2% 60, Net 61") Or TotalOrderTerms.Contains("3% April 15th, 2% May 15th, Net May 16th") _
                Or TotalOrderTerms.Contains("2% May 15th, Net May 16th") Then ReturnBool = True
        Return ReturnBool
    End Function

    ''' <summary>
    ''' Returns True when any available discount has a name equal to Code, ignoring case. It returns
    ''' False when the discount list is missing or has no match.
    ''' </summary>
    Private Function IsDiscountCodePresent(ByVal oC As WeltaRia.VSACommon, ByVal Code As String) As Boolean
        Dim ReturnValue As Boolean = False
        If Not oC.AvailableDiscounts Is Nothing Then
            Dim oANV As ZALDETIA.CommonLibrary.NameValue.clsNamefValue
            For Each oANV In oC.AvailableDiscounts
                ' Both sides are upper-cased, so for example "abc" matches a discount named "ABC".
                ' The loop stops at the first match.
                If oANV.Name.ToUpper = Code.ToUpper Then
                    ReturnValue = True
                    Exit For
                End If
            Next
        End If
        Return ReturnValue
    End Function

End Class
