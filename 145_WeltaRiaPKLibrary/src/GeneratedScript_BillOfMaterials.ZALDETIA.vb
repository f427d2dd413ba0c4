' Builds small private holder classes inside the bill-of-materials class. Each holder wraps one
' window, grille app or wrapping and reads a fixed set of values from it once, in its constructor.
' Each constructor stores the object and then runs its Init methods in a fixed order. Every Init
' method returns at once when that object is Nothing, so a holder built on Nothing keeps only its
' field defaults. Window holders find questions by group and name on the window, fall back to the
' parent window's FindQuestion for any still missing, and copy each found question's
' CurrentAnswerBackendName into a string field. Later code can then read these fields instead of
' repeating the lookups.
Imports ZALDETIA.Services
Imports ZALDETIA.Data
Imports ZALDETIA.DataObjects
Imports WeltaRia
Imports WeltaRia.BOMScriptHelper

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Classes for common Product Element caching to help speed up execution "

	Partial Private Class WindowInfo_WNAIV876
		''' <summary>
		''' Starts at 0 and keeps that value whenever nothing assigns a product type, for example
		''' when the holder wraps a Nothing window.
		''' </summary>
		Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Resolves the two sidelite questions and caches their current answers. The constructor
        ''' runs it after InitOtherFields and before InitQuestions2.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Looks on this window first. If the group lookup yields Nothing, both question fields
            ' stay Nothing so the parent lookup below can fill them.
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteStandardGlazingMethod = Group1_SidelitePanel.Questions("Sidelite Standard Glazing Method")
            End If
            ' The parent fallback runs only when the window has a parent, and only for questions
            ' the window's own group did not supply. An answer found on the window itself
            ' therefore wins over the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives whatever group FindQuestion reports back. Both calls share it, and
                ' nothing reads it afterwards.
                Dim tempGroup As QuestionGroup = Nothing

                ' The question field itself is passed so FindQuestion can fill it from the
                ' parent's "Sidelite Panel" group.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tempGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", tempGroup, Q3_SidelitePanel_SideliteStandardGlazingMethod)
            End If
            ' Answers are read only after both lookups, so they come from whichever window
            ' supplied the question. With no question found, the answer string stays Nothing. The
            ' string is a snapshot taken now, so answers changed on the window later show up only
            ' in a newly built holder.
            If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                QV3_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q3_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Same lookup pattern as InitQuestions1, applied to the door panel's glass family and
        ''' standard glazing method questions.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group4_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group4_DoorPanel Is Nothing Then
                Q5_DoorPanel_DoorGlassFamily = Group4_DoorPanel.Questions("Door Glass Family")
                Q6_DoorPanel_StandardGlazingMethod = Group4_DoorPanel.Questions("Standard Glazing Method")
            End If
            ' For a door panel question the window's own group did not yield, the parent window is
            ' searched under the same group and question names.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q5_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tempGroup, Q5_DoorPanel_DoorGlassFamily)
                If Q6_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tempGroup, Q6_DoorPanel_StandardGlazingMethod)
            End If
            If Not Q5_DoorPanel_DoorGlassFamily Is Nothing Then
                QV5_DoorPanel_DoorGlassFamilyAnswer = Q5_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q6_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV6_DoorPanel_StandardGlazingMethodAnswer = Q6_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Stores the window first, because every Init call reads oWindow and returns early when it
		''' is Nothing.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
            InitQuestions1()
            InitQuestions2()
		End Sub
	End Class

	''' <summary>
	''' Holds the product type plus the door and sidelite glass family answers for one window. The
	''' door question is resolved before the sidelite one.
	''' </summary>
	Private Class WindowInfo_WNAIV1052
		Public oWindow As AWindow
		Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Groups and questions are kept next to their answer strings, so callers can still reach
        ''' the live Question objects after construction.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String


		''' <summary>
		''' Copies the product type. On a Nothing window it returns early, leaving iPType at 0.
		''' </summary>
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

		End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' When the window's own "Door Panel" group is missing or lacks the question, the
            ' parent's FindQuestion is consulted. With no parent, the question and its answer both
            ' stay Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tempGroup, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Independent of InitQuestions1: a missing door group does not stop the sidelite lookup,
        ''' and the reverse also holds.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tempGroup, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Not Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Runs InitOtherFields, then the door lookup, then the sidelite lookup.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitOtherFields()
            InitQuestions1()
            InitQuestions2()
		End Sub
	End Class

	''' <summary>
	''' Gathers the series, product type, grille GPI, one sidelite answer and three door panel
	''' answers for one window, alongside CF_ Boolean pairs.
	''' </summary>
	Private Class WindowInfo_WNAIV873
		Public oWindow As AWindow
        ''' <summary>
        ''' Filled from the window's SeriesID. Stays 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Stays 0 unless a grille pattern is found on this window or its parent.
        ''' </summary>
        Public iGPI As Integer
        ''' <summary>
        ''' Each CFNotSet_ flag starts True next to its CF_ value, which starts False. The pairs
        ''' cover IsHingeThermoStock, IsInstLength8755 and IsInstLength8745.
        ''' </summary>
        Public CFNotSet_IsHingeThermoStock As Boolean = True
        Public CF_IsHingeThermoStock As Boolean
        Public CFNotSet_IsInstLength8755 As Boolean = True
        Public CF_IsInstLength8755 As Boolean
        Public CFNotSet_IsInstLength8745 As Boolean = True
        Public CF_IsInstLength8745 As Boolean
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_DoorGlassFamily As Question
        Public QV4_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q5_DoorPanel_StandardGlazingMethod As Question
        Public QV5_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q6_DoorPanel_GlassSize As Question
        Public QV6_DoorPanel_GlassSizeAnswer As String

        ''' <summary>
        ''' Reads plain window properties before any question lookup. The constructor calls it
        ''' first.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID

            iPType = oWindow.ProductType

            ' GetGrillePatternFromThisOrParent may give Nothing. The check below then leaves iGPI
            ' at 0 instead of dereferencing a null pattern.
            Dim oGrille As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If Not oGrille Is Nothing Then
                iGPI = oGrille.GPI
            End If

        End Sub


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tempGroup, Q2_SidelitePanel_SideliteGlassFamily)
            End If
            If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Fetches all three door panel questions from one group lookup, then fills each
        ''' still-missing one from the parent on its own. For example, the glass size can come from
        ''' the parent while the glass family comes from this window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group3_DoorPanel Is Nothing Then
                Q4_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions("Door Glass Family")
                Q5_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions("Standard Glazing Method")
                Q6_DoorPanel_GlassSize = Group3_DoorPanel.Questions("Glass Size")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                ' Each fallback is guarded separately, so a question already found on this window
                ' is never replaced by the parent's.
                If Q4_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tempGroup, Q4_DoorPanel_DoorGlassFamily)
                If Q5_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tempGroup, Q5_DoorPanel_StandardGlazingMethod)
                If Q6_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", tempGroup, Q6_DoorPanel_GlassSize)
            End If
            ' Each answer is copied under its own null check, so one missing question does not
            ' stop the others from being cached.
            If Not Q4_DoorPanel_DoorGlassFamily Is Nothing Then
                QV4_DoorPanel_DoorGlassFamilyAnswer = Q4_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q5_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV5_DoorPanel_StandardGlazingMethodAnswer = Q5_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Not Q6_DoorPanel_GlassSize Is Nothing Then
                QV6_DoorPanel_GlassSizeAnswer = Q6_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Stores the window, then runs InitOtherFields, the sidelite lookup and the door lookup in
		''' that order.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
		End Sub
	End Class

	''' <summary>
	''' Wraps one grille app and copies its GAI into iGAI at construction.
	''' </summary>
	Private Class GrilleAppInfo_WNAIV873
		Public ga As AGrilleApp
		Public iGAI As Integer

		''' <summary>
		''' Returns early on a Nothing grille app, so iGAI stays 0.
		''' </summary>
		<JitInPKCaching()> Private Sub InitOtherFields()
			If ga Is Nothing Then Return

			iGAI = ga.GAI

		End Sub

		<JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
			Me.ga = ga

			InitOtherFields()
		End Sub
	End Class

	''' <summary>
	''' Same shape as the grille holder above: the grille app reference and its GAI, read once.
	''' </summary>
	Private Class GrilleAppInfo_WNAIV878
		Public ga As AGrilleApp
		Public iGAI As Integer

		<JitInPKCaching()> Private Sub InitOtherFields()
			If ga Is Nothing Then Return

			iGAI = ga.GAI

		End Sub

		<JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
			Me.ga = ga

			InitOtherFields()
		End Sub
	End Class

	''' <summary>
	''' Same fields and lookup order as WindowInfo_WNAIV1052: the product type, then the door glass
	''' family, then the sidelite glass family.
	''' </summary>
	Private Class WindowInfo_WNAIV877
		Public oWindow As AWindow

        Public iPType As ProductTypes = 0
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String


		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

		End Sub

        ''' <summary>
        ''' Door glass family from this window's "Door Panel" group, else from the parent, else left
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tempGroup, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Sidelite glass family from this window's "Sidelite Panel" group, else from the parent,
        ''' else left Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tempGroup, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Not Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Stores the window before the three Init calls, which all read it.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
		End Sub
	End Class

	''' <summary>
	''' Keeps a grille app and its GAI. iGAI is 0 when the app is Nothing.
	''' </summary>
	Private Class GrilleAppInfo_WNAIV877
		Public ga As AGrilleApp
		Public iGAI As Integer

		<JitInPKCaching()> Private Sub InitOtherFields()
			If ga Is Nothing Then Return

			iGAI = ga.GAI

		End Sub

		<JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
			Me.ga = ga

			InitOtherFields()
		End Sub
	End Class

	''' <summary>
	''' Reads the two brickmould-related "Frame" questions for one window. It has no
	''' InitOtherFields, so the product type is not cached here.
	''' </summary>
	Private Class WindowInfo_WNAIV952
		Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldInstallation As Question
        Public QV2_Frame_BrickmouldInstallationAnswer As String
        Public Q3_Frame_BrickmouldorNailFin As Question
        Public QV3_Frame_BrickmouldorNailFinAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Both frame questions come from the same group. If the group is Nothing, both fall
            ' through to the parent lookup.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")
                Q3_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", tempGroup, Q2_Frame_BrickmouldInstallation)
                If Q3_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tempGroup, Q3_Frame_BrickmouldorNailFin)
            End If
            ' Stored as answer backend names, so any comparison by callers is against those names,
            ' not display text.
            If Not Q2_Frame_BrickmouldInstallation Is Nothing Then
                QV2_Frame_BrickmouldInstallationAnswer = Q2_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_BrickmouldorNailFin Is Nothing Then
                QV3_Frame_BrickmouldorNailFinAnswer = Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Only the question lookup runs, since this holder keeps no other window properties.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
	End Class

	''' <summary>
	''' Caches the custom exterior jamb extension width and the interior jamb extension application
	''' method for one window.
	''' </summary>
	Private Class WindowInfo_WNAIV954
		Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CustomExteriorJambExtensionWidth As Question
        Public QV2_Frame_CustomExteriorJambExtensionWidthAnswer As String
        Public Q3_Frame_InteriorJambExtensionApplicationMethod As Question
        Public QV3_Frame_InteriorJambExtensionApplicationMethodAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_CustomExteriorJambExtensionWidth = Group1_Frame.Questions("Custom Exterior Jamb Extension Width")
                Q3_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_Frame_CustomExteriorJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", tempGroup, Q2_Frame_CustomExteriorJambExtensionWidth)
                If Q3_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", tempGroup, Q3_Frame_InteriorJambExtensionApplicationMethod)
            End If
            ' The width is kept as the answer's backend name string. No numeric conversion happens
            ' here.
            If Not Q2_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                QV2_Frame_CustomExteriorJambExtensionWidthAnswer = Q2_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                QV3_Frame_InteriorJambExtensionApplicationMethodAnswer = Q3_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Stores the window and runs the single lookup.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
	End Class

	''' <summary>
	''' Stores one wrapping's width and height as Singles, read once from GetWidth and GetHeight.
	''' </summary>
	Private Class WrapInfo_WNAIV968
		Public oWrap As MIREVELWrapping
		Public fWrapWidth As Single
		Public fWrapHeight As Single

		''' <summary>
		''' With a Nothing wrapping, both sizes stay 0.
		''' </summary>
		<JitInPKCaching()> Private Sub InitOtherFields()
			If oWrap Is Nothing Then Return

			fWrapWidth = oWrap.GetWidth
			fWrapHeight = oWrap.GetHeight

		End Sub

		''' <summary>
		''' Assigns oWrap before InitOtherFields, which reads it.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWrap As MIREVELWrapping)
			Me.oWrap = oWrap

			InitOtherFields()
		End Sub
	End Class

	''' <summary>
	''' Holds three "Frame" answers and a CF_ pair for toplite presence for one window.
	''' </summary>
	Private Class WindowInfo_WNAIV951
		Public oWindow As AWindow
        ''' <summary>
        ''' CFNotSet_IsToplitePresent starts True, while CF_IsToplitePresent starts False.
        ''' </summary>
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                ' "Jamb Width" is cached as its answer backend name string, like the other two
                ' frame questions.
                Q4_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
            End If
            ' For any of the three frame questions still Nothing, the parent window is searched
            ' under the same "Frame" group name.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tempGroup, Q2_Frame_BrickmouldorNailFin)
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tempGroup, Q3_Frame_ExteriorFrameMaterial)
                If Q4_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tempGroup, Q4_Frame_JambWidth)
            End If
            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_JambWidth Is Nothing Then
                QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Question lookup is the only initialisation this holder performs.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
	End Class

	''' <summary>
	''' Besides the GAI, reads four painting and colour questions straight from the grille app.
	''' </summary>
	Private Class GrilleAppInfo_WNAIV891
		Public ga As AGrilleApp
		Public iGAI As Integer

        Public Q1_ga_PaintGrilles As Question
        Public QV1_ga_PaintGrillesAnswer As String
        Public Q2_ga_Paintedgrillconfiguration As Question
        Public QV2_ga_PaintedgrillconfigurationAnswer As String
        Public Q3_ga_PaintedColor As Question
        Public QV3_ga_PaintedColorAnswer As String
        Public Q4_ga_GrilleColor As Question
        Public QV4_ga_GrilleColorAnswer As String


        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return

            iGAI = ga.GAI

        End Sub

        ''' <summary>
        ''' Questions come directly from ga.Questions, with no group and no parent fallback. A
        ''' question missing on this grille app leaves its field and its answer Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Return

            Q1_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q2_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q3_ga_PaintedColor = ga.Questions("Painted Color")
            Q4_ga_GrilleColor = ga.Questions("Grille Color")
            If Not Q1_ga_PaintGrilles Is Nothing Then
                QV1_ga_PaintGrillesAnswer = Q1_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Not Q2_ga_Paintedgrillconfiguration Is Nothing Then
                QV2_ga_PaintedgrillconfigurationAnswer = Q2_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Not Q3_ga_PaintedColor Is Nothing Then
                QV3_ga_PaintedColorAnswer = Q3_ga_PaintedColor.CurrentAnswerBackendName
            End If
            If Not Q4_ga_GrilleColor Is Nothing Then
                QV4_ga_GrilleColorAnswer = Q4_ga_GrilleColor.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' InitOtherFields runs before InitQuestions1. Both return early on a Nothing grille app.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
			Me.ga = ga

            InitOtherFields()
            InitQuestions1()
		End Sub
	End Class

	''' <summary>
	''' Reads three named dimensions of one window: two numeric values and one answer name.
	''' </summary>
	Private Class WindowInfo_WNAIV648
		Public oWindow As AWindow
        Public D1_PanelHeightFree As Dimension
        ''' <summary>
        ''' Left at -1 when "Panel Height" is not found, so a caller can tell a missing dimension
        ''' from a found value of 0.
        ''' </summary>
        Public DV1_PanelHeightValue As Single = -1
        Public D2_CallHeight As Dimension
        ''' <summary>
        ''' "Call Height" is read as an answer backend name rather than a number, so this field is a
        ''' String while the other two are Singles.
        ''' </summary>
        Public DV2_CallHeightAnswer As String
        Public D3_FrameHeightFree As Dimension
        Public DV3_FrameHeightValue As Single = -1


        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Return


            ' FindDimension gets the field itself to fill. If it stays Nothing, DV1 keeps -1.
            ' Dimensions have no parent fallback.
            oWindow.FindDimension("Panel Height", D1_PanelHeightFree)
            If Not D1_PanelHeightFree Is Nothing Then
                DV1_PanelHeightValue = D1_PanelHeightFree.Value
            End If
            oWindow.FindDimension("Call Height", D2_CallHeight)
            If Not D2_CallHeight Is Nothing Then
                DV2_CallHeightAnswer = D2_CallHeight.CurrentAnswerBackendName
            End If
            ' Same pattern for "Frame Height": DV3 stays -1 unless the dimension is found.
            oWindow.FindDimension("Frame Height", D3_FrameHeightFree)
            If Not D3_FrameHeightFree Is Nothing Then
                DV3_FrameHeightValue = D3_FrameHeightFree.Value
            End If

        End Sub


		''' <summary>
		''' Only dimensions are read here. No question groups are involved.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow

			InitDimensions()
		End Sub
	End Class

	''' <summary>
	''' Caches one window's "Hinge Type" answer from its "Hardware" group, falling back to the
	''' parent window.
	''' </summary>
	Private Class WindowInfo_WNAIV28
		Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HingeType As Question
        Public QV2_Hardware_HingeTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
            End If
            ' The parent is consulted only when this window has one and its own group gave no
            ' "Hinge Type" question.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing

                If Q2_Hardware_HingeType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", tempGroup, Q2_Hardware_HingeType)
            End If
            ' When neither window supplies the question, the hinge type answer stays Nothing
            ' rather than an empty string.
            If Not Q2_Hardware_HingeType Is Nothing Then
                QV2_Hardware_HingeTypeAnswer = Q2_Hardware_HingeType.CurrentAnswerBackendName
            End If

        End Sub


		''' <summary>
		''' Stores the window, then runs the single hinge type lookup.
		''' </summary>
		<JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
	End Class

#End Region

End Class
