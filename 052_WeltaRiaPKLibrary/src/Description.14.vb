' Builds English or French text descriptions of slider units, slab-only doors and thermo glass
' units from the windowsets of a VSACommon, plus helpers that read a single question's answer.
' Each builder walks WindowSets and their Windows and collects per-window fragments (frame, glass,
' grilles, hardware, screen, color) from other GenerateDescription_ helpers of the partial class.
' It joins those fragments with CrLf under labels chosen by TranslateTo. The slider builder picks
' its fragments from the unit type parsed per windowset, lists identical window blocks once, then
' adds a tag and an overall-size footer.
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.ControlChars
Imports WeltaRia

Partial Public Class Description
	Inherits GeneratedScript_Description

#Region "Internal Variables"

#End Region

#Region "Public properties"
#End Region

#Region "Generate Unit Types"


#End Region

#Region "DescriptionByType"

#End Region

#Region "Sliders"
	''' <summary>
	''' Produces one text block per window, keeps distinct blocks in first-seen order and joins
	''' them, then appends the unit tag and, unless a PanelOnly, GlassOnly or ScreenOnly window
	''' turned it off, the overall tip-to-tip size footer. DrawingSuppliedByCustomer and EnergyStar
	''' carry across windows, so the footer reflects whether any window had a customer drawing and
	''' the EnergyStar text of the last non-TopLite window.
	''' </summary>
	Private Function GenerateDescriptionSlider(ByVal oCommon As VSACommon) As String
		Dim returnString, returnStringNotice As String
		Dim DescriptionType As SliderDescriptionType
		Dim DisplayDimensions As Boolean
		Dim EnergyStar As String
		Dim DrawingSuppliedByCustomer As Boolean

		returnString = ""
		Dim sUnitTag As String
		Dim sSlider As String
		Dim compiledDescriptionList As New List(Of String)
		DescriptionType = SliderDescriptionType.CompleteUnit
		DisplayDimensions = True
		EnergyStar = ""
		DrawingSuppliedByCustomer = False
		returnStringNotice = ""

		For Each oWindowset As Windowset In oCommon.WindowSets
			For Each ow As Window In oWindowset.Windows

				sSlider = ""
				' The unit type is re-parsed from the windowset for every window, so all windows
				' of one windowset take the same branch below.
				DescriptionType = GenerateDescription_Get_unit_type_parser(oWindowset)

				' Sticky flag: once any window reports a customer drawing, it stays True for the
				' footer.
				If isDrawingSuppliedByCustomer(ow) Then
					DrawingSuppliedByCustomer = True
				End If

				Dim sCombo As String
				' The name/series block is always requested as CompleteUnit; for part-only types
				' the Else branch below reshapes it instead of asking for another form.
				sCombo = GenerateDescription_Name_and_Series(oCommon, oWindowset, True, HingeDescriptionType.CompleteUnit)


				Dim row1, colorfinish2, grid, frame, color, hardware, screen, glass, rowRequiredPanels, sTransom, sSillRow As String

				' Display row 1
				Dim sGardenID As String
				sGardenID = GenerateDescription_Generic("Garden", ow)
				Dim sUnitString As String = GenerateDescription_Unit(ow)


				If (DescriptionType = SliderDescriptionType.CompleteUnit) Then
					sSlider &= sCombo & vbCrLf
					' The garden line is added only when its text is not already in the block, for
					' example when the name/series text already contains it.
					If sGardenID.Length > 0 AndAlso sSlider.Contains(sGardenID) = False Then
						sSlider &= sGardenID & vbCrLf
					End If
					If sUnitString.Length > 0 Then
						sSlider &= sUnitString & vbCrLf
					End If
				Else
					' For part-only types the second line of the name block becomes "<UNIT TYPE>
					' for <series line> door <operation>", with " pour porte " in French and no
					' trailing " door". Other lines are copied unchanged.
					Dim sUnitType As String
					sUnitType = GenerateDescription_Unit_SingleQuestion(ow, qgUNITTYPE)
					Dim j As Integer
					Dim sLineSplit() As String
					Dim s As String
					sLineSplit = sCombo.Split(ControlChars.Cr)
					s = ""
					For j = 0 To sLineSplit.Length - 1
						If j = 1 Then
							s = s & sUnitType.ToUpper
							If Me.TranslateTo = DescriptionLanguage.French Then
								s = s & " pour porte "
							Else
								s = s & " for "
							End If
							s = s & sLineSplit(j).Substring(1)
							If Me.TranslateTo = DescriptionLanguage.English Then
								s = s & " door"
							End If
							s = s & " " & GenerateDescription_Unit_Addon_Operation(ow)
						Else
							s = s & sLineSplit(j).Replace(ControlChars.CrLf, " ")
						End If
						If j <> sLineSplit.Length - 1 Then
							s = s & ControlChars.CrLf
						End If
					Next
					sSlider &= s & vbCrLf

					If sGardenID.Length > 0 AndAlso sSlider.Contains(sGardenID) = False Then
						sSlider &= sGardenID & vbCrLf
					End If
				End If

				' Display row 3
				rowRequiredPanels = ""
				' The required-panels row exists only for part-only types. Only the PanelOnly and
				' GlassOnly cases use it.
				If DescriptionType <> SliderDescriptionType.CompleteUnit Then
					rowRequiredPanels = GenerateDescriptionSlider_RequiredPanels(ow, DescriptionType) & vbCrLf
				End If
				' Display row 4
				grid = ""
				grid = GenerateDescription_GetGrilleData(ow)
				' Commas are stripped from the grille text before it is labeled.
				grid = grid.Replace(",", "")

				colorfinish2 = ""
				color = GenerateDescription_Generic("Base Color", ow)
				colorfinish2 = GenerateDescription_ColorFinish(ow)

				' Column 1 header and Details 
				frame = ""
				' TopLite IWP products use the toplite frame helper and the glass/door-panel
				' helper. Other products use the slider helpers, and only the slider glass path
				' sets EnergyStar.
				If ow.ProductType = ProductTypes.TopLiteIWP Then
					frame = GenerateDescription_Frame2_Toplite(ow)
				Else
					frame = GenerateDescription_Frame2_Slider(ow)
				End If

				' Display row 7 - Hardware
				hardware = ""
				hardware = GenerateDescription_Hardware(ow, , DescriptionType)

				'Display row 10 - Screen
				screen = GenerateDescription_Screen_Slider(ow, DescriptionType)

				glass = ""
				If ow.ProductType = ProductTypes.TopLiteIWP Then
					glass = GenerateDescription_GlassAndDoorPanel(ow, HingeDescriptionType.CompleteUnit)
				Else
					glass = GenerateDescription_Glass_Slider(ow)
					EnergyStar = GenerateDescription_Glass_Slider_EnergyStar(ow)
				End If
				' End first column 
				Select Case DescriptionType
					Case SliderDescriptionType.CompleteUnit
						If Me.TranslateTo = DescriptionLanguage.French Then
							If color <> "" Then
								' These replaces strip "Couleur " and "de base de l'aluminium"
								' from the generic color text, so the "Couleur de base :" label is
								' not repeated.
								color = color.Replace("Couleur ", "")
								color = color.Replace("de base de l'aluminium", "")
								sSlider &= "Couleur de base : " & color & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
							If grid <> "" Then
								sSlider &= "Carrelage : " & grid & vbCrLf
							End If
							If glass <> "" Then
								sSlider &= "Verre : " & glass & vbCrLf
							End If

							If frame <> "" Then
								sSlider &= "Cadre : " & frame & vbCrLf
							End If
							If hardware.Length > 0 Then
								sSlider &= "Quincaillerie : " & hardware & vbCrLf
							End If
							If screen.Length > 0 Then
								sSlider &= "Moustiquaire : " & screen & vbCrLf
							End If
						Else
							If color <> "" Then
								color = color.Replace("Base Color ", "")
								sSlider &= "Base color : " & color & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
							If grid <> "" Then
								sSlider &= "Grills : " & grid & vbCrLf
							End If
							If glass <> "" Then
								sSlider &= "Glass : " & glass & vbCrLf
							End If

							If frame <> "" Then
								sSlider &= "Frame : " & frame & vbCrLf
							End If
							If hardware.Length > 0 Then
								sSlider &= "Hardware : " & hardware & vbCrLf
							End If
							If screen.Length > 0 Then
								sSlider &= "Screen : " & screen & vbCrLf
							End If
						End If
					Case SliderDescriptionType.Brickmould
					Case SliderDescriptionType.PanelOnly
						' DisplayDimensions is never set back to True, so one PanelOnly, GlassOnly
						' or ScreenOnly window removes the dimension footer for the whole result.
						DisplayDimensions = False
						If rowRequiredPanels <> "" Then sSlider &= rowRequiredPanels & vbCrLf


						' hardware
						If Me.TranslateTo = DescriptionLanguage.French Then
							If hardware.Length > 0 Then
								sSlider &= "Quincaillerie : " & hardware & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
						Else
							If hardware.Length > 0 Then
								sSlider &= "Hardware : " & hardware & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If

						End If

					Case SliderDescriptionType.GlassOnly
						DisplayDimensions = False
						' rowRequiredPanels already ends with vbCrLf, so no break is added here.
						' PanelOnly appends another vbCrLf and so leaves a blank line.
						If rowRequiredPanels <> "" Then sSlider &= rowRequiredPanels
						' Display row 4 - grill
						If Me.TranslateTo = DescriptionLanguage.French Then
							If grid <> "" Then
								sSlider &= "Carrelage : " & grid & vbCrLf
							End If
							If glass <> "" Then
								sSlider &= "Verre : " & glass & vbCrLf
							End If
						Else
							If grid <> "" Then
								sSlider &= "Grills : " & grid & vbCrLf
							End If
							If glass <> "" Then
								sSlider &= "Glass : " & glass & vbCrLf
							End If
						End If


						' Display row 5 - Exterior Color
						If Me.TranslateTo = DescriptionLanguage.French Then
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
						Else
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
						End If

					' Frame parts (head, jambs, sill) list only frame and color finish, and they
					' keep the dimension footer.
					Case SliderDescriptionType.Head, SliderDescriptionType.LeftJamb, SliderDescriptionType.RightJamb, SliderDescriptionType.Sill, SliderDescriptionType.Jambs
						If Me.TranslateTo = DescriptionLanguage.French Then
							If frame <> "" Then
								sSlider &= "Cadre : " & frame & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
						Else
							If frame <> "" Then
								sSlider &= "Frame : " & frame & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
						End If
						' End frame design
					Case SliderDescriptionType.ScreenOnly
						DisplayDimensions = False

						Dim colorfinishproper As String
						colorfinishproper = ""

						' A failure in the by-side color lookup is swallowed and leaves
						' colorfinishproper empty, so the base-color fallback below runs.
						Try
							colorfinishproper = GenerateDescription_ColorFinishBySide(ow, ColorFinishBySideMode.Exterior, SliderDescriptionType.ScreenOnly)
						Catch ex As Exception

						End Try

						If Me.TranslateTo = DescriptionLanguage.French Then

							If colorfinishproper <> "" Then
								sSlider &= "Peinturé " & colorfinishproper & vbCrLf
							ElseIf ow.SeriesID <> 18 Then
								colorfinishproper = GenerateDescription_Screen_Slider_Color(ow)
								sSlider &= "Couleur de base : " & colorfinishproper & vbCrLf
							End If

							If screen.Length > 0 Then
								sSlider &= "Moustiquaire : " & screen & vbCrLf
							End If
						Else

							If colorfinishproper <> "" Then
								sSlider &= "Painted " & colorfinishproper & vbCrLf
							ElseIf ow.SeriesID <> 18 Then
								colorfinishproper = GenerateDescription_Screen_Slider_Color(ow)
								sSlider &= "Base Color : " & colorfinishproper & vbCrLf
							End If

							If screen.Length > 0 Then
								sSlider &= "Screen : " & screen & vbCrLf
							End If
						End If
					Case SliderDescriptionType.FrameOnly
						' Any backend name that does not contain "ASSEMBLED" is labeled knocked
						' down.
						If CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNIT_TYPE__ASSEMBLY).Contains("ASSEMBLED") = False Then
							If Me.TranslateTo = DescriptionLanguage.French Then
								sSlider &= "Démonté" & ControlChars.CrLf
							Else
								sSlider &= "Knocked Down" & ControlChars.CrLf
							End If
						Else
							If Me.TranslateTo = DescriptionLanguage.French Then
								sSlider &= "Assemblé" & ControlChars.CrLf
							Else
								sSlider &= "Assembled" & ControlChars.CrLf
							End If
						End If

						If Me.TranslateTo = DescriptionLanguage.French Then
							If color <> "" Then
								color = color.Replace("Couleur ", "")
								color = color.Replace("de base de l'aluminium", "")
								sSlider &= "Couleur de base : " & color & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
							If frame <> "" Then
								sSlider &= "Cadre : " & frame & vbCrLf
							End If
							If hardware.Length > 0 Then
								sSlider &= "Quincaillerie : " & hardware & vbCrLf
							End If
						Else
							If color <> "" Then
								color = color.Replace("Base Color ", "")
								sSlider &= "Base color : " & color & vbCrLf
							End If
							If colorfinish2 <> "" Then
								sSlider &= colorfinish2 & vbCrLf
							End If
							If frame <> "" Then
								sSlider &= "Frame : " & frame & vbCrLf
							End If
							If hardware.Length > 0 Then
								sSlider &= "Hardware : " & hardware & vbCrLf
							End If
						End If
				End Select
				' Blocks are compared by exact string equality, so several identical windows in
				' one windowset are listed once, while blocks that differ by any character are all
				' kept.
				Dim exist As Object
				exist = False
				For Each element As String In compiledDescriptionList
					If sSlider = element Then
						exist = True
						Exit For
					End If
				Next
				If exist = False Then
					compiledDescriptionList.Add(sSlider)
				End If
			Next
		Next
		' Blocks are joined with a single CrLf. Each block already ends with vbCrLf, so
		' consecutive blocks are separated by a blank line.
		For Each descrip As String In compiledDescriptionList
			If returnString.Length > 0 Then
				returnString &= ControlChars.CrLf
			End If
			returnString &= descrip
		Next

		sUnitTag = GenerateDescription_Tag(oCommon)
		If sUnitTag <> "" Then
			' The tag is set off with a CrLf before and after it.
			returnString = returnString & vbCrLf & sUnitTag & vbCrLf
		End If
		If DisplayDimensions Then
			returnString = returnString & vbCrLf
			If Me.TranslateTo = DescriptionLanguage.English Then
				returnString = returnString & "Overall Tip to Tip Frame Size "
			Else
				returnString = returnString & "Dimensions hors-tout du cadre "
			End If
			' The size is always computed for the whole VSACommon as CompleteUnit, whatever the
			' window types were.
			returnString = returnString & GenerateDescription_OverallTipToTipSize(oCommon, HingeDescriptionType.CompleteUnit)
			If DrawingSuppliedByCustomer Then
				If Me.TranslateTo = DescriptionLanguage.French Then
					returnString = returnString & ControlChars.CrLf & ControlChars.CrLf & "Dessin fourni par le consommateur."
				Else
					returnString = returnString & ControlChars.CrLf & ControlChars.CrLf & "Drawing supplied by the consumer."
				End If
			End If
			' The EnergyStar line reads the same in both languages. It appears only inside the
			' dimension footer.
			If Me.TranslateTo = DescriptionLanguage.French Then
				If Not EnergyStar = "" Then
					returnString = returnString & ControlChars.CrLf & ControlChars.CrLf & "EnergySTAR : " & EnergyStar
				End If
			Else
				If Not EnergyStar = "" Then
					returnString = returnString & ControlChars.CrLf & ControlChars.CrLf & "EnergySTAR : " & EnergyStar
				End If
			End If
		End If
		If returnStringNotice <> "" Then
			returnStringNotice = returnStringNotice & ControlChars.CrLf
		End If
		' A non-empty notice would be placed ahead of the description on its own line.
		returnString = returnStringNotice & returnString
		Return returnString
	End Function

	''' <summary>
	''' Returns kick panel - sill line
	''' </summary>
	''' <param name="ow"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GenerateDescription_KickPanel(ByVal oW As Window) As String
		' Returns the answer text of the direct-set sidelite option, translated to French when
		' needed. For the "Other" option, the mull post height is appended as "<name> = <value>"
		' followed by an inch mark. The result is empty when the group or question is missing, the
		' question is hidden, or the answer is UNANSWERED.
		Dim returnString As String
		Dim tmpString As String
		Dim frame As String
		Dim SillHeight As String = ""

		returnString = ""
		tmpString = ""

		' Fix 5802
		If oW.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso oW.QuestionGroups(qgUNITTYPE).Questions("Direct Set Sidelite Options") IsNot Nothing AndAlso oW.QuestionGroups(qgUNITTYPE).Questions("Direct Set Sidelite Options").Visible Then
			Dim oQuestiomn As Question
			oQuestiomn = oW.QuestionGroups(qgUNITTYPE).Questions.Item("Direct Set Sidelite Options")

			Dim kick As String
			Dim kickbackend As String
			Dim kickbackendanswer As String

			kickbackend = ""
			' This upper-cased copy serves only the UNANSWERED test. The height Select below
			' compares CurrentAnswerBackendName, case-sensitively, against mixed-case names such
			' as "Other".
			kickbackend = oQuestiomn.CurrentAnswer.BackendName.ToUpper
			kickbackendanswer = oQuestiomn.CurrentAnswer.StringValue
			kick = oQuestiomn.DisplayName

			'Status 4508

			Select Case oQuestiomn.CurrentAnswerBackendName
				Case "Other"
					If oW.QuestionGroups(qgUNITTYPE).Questions("Height of Mull Post (Floor to Center of Mull Post)") IsNot Nothing Then
						If (TranslateTo = DescriptionLanguage.French) Then
							' The float value is followed by a literal double quote, so a value of
							' 36.5 gives "<name> = 36.5" followed by an inch mark.
							SillHeight = Me.TranslateValuetoFrench_Question(oW.QuestionGroups(qgUNITTYPE).Questions.Item("Height of Mull Post (Floor to Center of Mull Post)").DisplayName) & " = " & oW.QuestionGroups(qgUNITTYPE).Questions.Item("Height of Mull Post (Floor to Center of Mull Post)").CurrentFloatValue.ToString & """"
						Else
							SillHeight = oW.QuestionGroups(qgUNITTYPE).Questions.Item("Height of Mull Post (Floor to Center of Mull Post)").DisplayName & " = " & oW.QuestionGroups(qgUNITTYPE).Questions.Item("Height of Mull Post (Floor to Center of Mull Post)").CurrentFloatValue.ToString & """"
						End If
					End If
				Case "Steel Sidelite"
				Case "PVC Direct Set"
				Case Else
			End Select

			Select Case kickbackend
				Case "UNANSWERED"
				Case Else
					If kickbackendanswer <> "" Then
						If returnString.Length > 0 Then
							returnString &= ", "
						End If
						If Me.TranslateTo = DescriptionLanguage.French Then
							returnString &= TranslateValuetoFrench_Answer(kickbackendanswer)
						Else
							returnString &= kickbackendanswer
						End If
					End If
			End Select

		End If
		' The height is appended only when answer text was written, so the "Other" option with an
		' empty answer string returns an empty result.
		If (returnString.Length > 0 And SillHeight.Length > 0) Then
			returnString &= ", " & SillHeight
		End If

		Return returnString
	End Function

#End Region

#Region "SlabOnly"
	''' <summary>
	''' Describes only the first window of each windowset. It writes the name/series header with the
	''' parsed hinge type. For CompleteUnit it adds the unit and venting line, color finish, door
	''' panel, validated grilles, hardware and screen. PanelOnly and other types get only the
	''' header.
	''' </summary>
	Private Function GenerateDescriptionSlabOnly(ByVal oCommon As VSACommon) As String
		Dim returnString As String = ""
		Dim i As Integer = 0
		Dim uType As HingeDescriptionType = HingeDescriptionType.CompleteUnit
		Dim alrDrawn As Boolean = False
		For Each oWindowset As Windowset In oCommon.WindowSets
			If alrDrawn Then

			Else
				' A CrLf is added before every windowset after the first. Since the previous block
				' ends with CrLf, this leaves a blank line between windowsets.
				If returnString.Length > 0 Then
					returnString &= ControlChars.CrLf
				End If

				uType = GenerateDescription_Get_unit_type_parser(oWindowset)
				returnString &= GenerateDescription_Name_and_Series(oCommon, oWindowset, False, uType) & CrLf

				Dim oW As Window
				' Windows(0) is the only window read; any further windows in the set add nothing.
				oW = oWindowset.Windows(0)

				Select Case uType

					Case HingeDescriptionType.CompleteUnit
						If oW IsNot Nothing Then

							Dim sUnit As String
							sUnit = GenerateDescription_Unit(oW)
							returnString &= sUnit & GenerateDescription_OperationVenting2(oWindowset) & CrLf

							Dim colorfinish As String
							colorfinish = ""
							colorfinish = GenerateDescription_ColorFinish2(oWindowset, oW)

							Dim slab As String
							slab = ""
							slab = GenerateDescription_GlassAndDoorPanel(oW, HingeDescriptionType.CompleteUnit)

							Dim sGrids As String
							sGrids = GenerateDescription_GetGrilleData(oW)
							' Grille text is dropped when the presence check fails, even if the
							' grille helper returned text.
							If GenerateDescription_ValidateGrillPresence(oW) = False Then
								sGrids = ""
							End If
							If Me.TranslateTo = DescriptionLanguage.French Then
								If colorfinish <> "" Then
									returnString &= colorfinish & CrLf
								End If
								If slab <> "" Then
									returnString &= "Panneau de porte : " & slab & CrLf
								End If
								If sGrids <> "" Then
									returnString &= "Carrelages : " & sGrids & CrLf
								End If
							Else
								If colorfinish <> "" Then
									returnString &= colorfinish & CrLf
								End If
								If slab <> "" Then
									returnString &= "Door panel : " & slab & CrLf
								End If
								If sGrids <> "" Then
									returnString &= "Grills : " & sGrids & CrLf
								End If
							End If
						End If
						If oW IsNot Nothing Then
							Dim hw As String
							hw = ""
							hw = GenerateDescription_Hardware(oW, , HingeDescriptionType.CompleteUnit)
							Dim screen As String
							' The screen text comes from the generic question-group helper, not
							' the slider screen helper.
							screen = GenerateDescription_Generic(qgSCREEN, oW)
							If Me.TranslateTo = DescriptionLanguage.French Then
								If hw.Length > 0 Then
									returnString &= "Quincaillerie : " & hw & CrLf
								End If
								If screen.Length > 0 Then
									returnString &= "Moustiquaire : " & screen & CrLf
								End If
							Else
								If hw.Length > 0 Then
									returnString &= "Hardware : " & hw & CrLf
								End If
								If screen.Length > 0 Then
									returnString &= "Screen : " & screen & CrLf
								End If
							End If
						End If
					Case HingeDescriptionType.PanelOnly
					Case Else

				End Select
			End If
		Next

		Return returnString
	End Function
#End Region

#Region "Thermograils"
	''' <summary>
	''' Emits one block per window: the glass/door panel text requested as GlassOnly, then the color
	''' finish and validated grilles, each on its own line. Blocks are separated by a blank line,
	''' and no duplicate filtering or footer is applied.
	''' </summary>
	Private Function GenerateDescriptionThermo(ByVal oCommon As VSACommon) As String
		Dim returnstring As String

		returnstring = ""

		For Each oWindowset As Windowset In oCommon.WindowSets
			For Each ow As Window In oWindowset.Windows
				If returnstring.Length > 0 Then
					returnstring &= (ControlChars.CrLf & ControlChars.CrLf)
				End If
				returnstring &= GenerateDescription_GlassAndDoorPanel(ow, HingeDescriptionType.GlassOnly)

				Dim colorfinish As String
				colorfinish = ""
				colorfinish = GenerateDescription_ColorFinish(ow)

				If colorfinish <> "" Then
					returnstring &= ControlChars.CrLf & colorfinish
				End If

				Dim sGrids As String
				sGrids = GenerateDescription_GetGrilleData(ow)
				If GenerateDescription_ValidateGrillPresence(ow) = False Then
					sGrids = ""
				End If
				If sGrids <> "" Then
					If Me.TranslateTo = DescriptionLanguage.French Then
						returnstring &= ControlChars.CrLf & "Carrelages : " & sGrids
					Else
						returnstring &= ControlChars.CrLf & "Grills : " & sGrids
					End If
				End If
			Next
		Next

		Return returnstring
	End Function
#End Region

	''' <summary>
	''' Returns the current answer text of one question, formatted and possibly translated. The
	''' result is empty when the window is Nothing, the question is missing or hidden, it has no
	''' current answer, the answer is UNANSWERED, or its backend name matches the blacklist.
	''' </summary>
	Private Function GenerateDescription_SingleQuestion(ByVal ow As Window, ByVal QuestionGroup As String, ByVal QuestionName As String, ByVal targetLanguage As DescriptionLanguage, Optional BAckEndAnswerBlackList As String = "", Optional SkipRegularFiltering As Boolean = False) As String
		Dim returnstring As String = ""

		If ow Is Nothing Then
			Return returnstring
		End If

		Dim oQuestiomn As Question
		oQuestiomn = CSSharedFunctions.GetQuestion(ow, QuestionGroup, QuestionName)

		If oQuestiomn IsNot Nothing AndAlso oQuestiomn.Visible AndAlso oQuestiomn.CurrentAnswer IsNot Nothing Then
			Dim colorkind As String
			Dim colorkindAnswer As String
			colorkind = ""
			colorkind = oQuestiomn.CurrentAnswer.BackendName.ToUpper
			colorkindAnswer = oQuestiomn.CurrentAnswer.StringValue
			Dim displayName As String
			displayName = oQuestiomn.DisplayName
			If SkipRegularFiltering = False Then
				' Formatting runs before the UNANSWERED and blacklist checks below.
				' SkipRegularFiltering bypasses it entirely.
				GenerateDescription_QuestionFormatter(QuestionGroup, oQuestiomn.BackendName, displayName, colorkindAnswer, oQuestiomn.CurrentAnswer.BackendName)
			End If

			' The result is blanked when either the answer text (compared case-insensitively) or
			' the upper-cased backend name equals UNANSWERED.
			Select Case colorkindAnswer.ToUpper
				Case "UNANSWERED"
					colorkindAnswer = ""
			End Select

			Select Case colorkind
				Case "UNANSWERED"
					colorkindAnswer = ""
			End Select


			If BAckEndAnswerBlackList <> "" Then
				' Blacklist entries are substring tests on the upper-cased backend name.
				' "GLASS|SCREEN" blanks a backend "CLEAR GLASS". An empty entry, from "A||B" or a
				' trailing "|", matches every name and so blanks every answer.
				If BAckEndAnswerBlackList.Contains("|") Then
					Dim splitString() As String
					Dim id As String
					splitString = BAckEndAnswerBlackList.ToUpper.Split("|"c)
					For Each id In splitString
						If oQuestiomn.CurrentAnswer.BackendName.ToUpper.Contains(id) Then
							colorkindAnswer = ""
							Exit For
						End If
					Next
				Else
					' A single entry without "|" gets the same case-insensitive substring test.
					If oQuestiomn.CurrentAnswer.BackendName.ToUpper.Contains(BAckEndAnswerBlackList.ToUpper) Then
						colorkindAnswer = ""
					End If
				End If
			End If

			If colorkindAnswer <> "" Then
				If targetLanguage = DescriptionLanguage.French Then
					' Translation follows the targetLanguage argument, not TranslateTo, so callers
					' can request a language other than the instance default.
					returnstring = Me.TranslateValuetoFrench_Answer(colorkindAnswer)
				Else
					returnstring = colorkindAnswer
				End If

			End If
		End If
		Return returnstring
	End Function

End Class
