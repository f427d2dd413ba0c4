' Declares private nested holder classes, each wrapping one AWindow and recording values taken
' from it when the holder is constructed. The simplest holders store only the window plus Boolean
' pairs: a CFNotSet_ flag that starts True and a CF_ value that starts False, for other code to
' fill later. Richer holders copy SeriesID, ProductType or BaseProductType in InitOtherFields,
' then in InitQuestions1 look up named questions on the window. They fall back to the parent
' window for any question not found and keep each found question's CurrentAnswerBackendName as a
' string. Where a constructor calls both initializers it calls InitOtherFields first, and each
' initializer returns early on a Nothing window, leaving the fields at their defaults.
Option Explicit On
Option Strict On
Imports System.Reflection
Imports System.Data.SqlClient
Imports ZALDETIA.Framework.DataLayer

Imports ZALDETIA.DataServicesLayer
Imports ZALDETIA.BusinessLogicLayer
Imports ZALDETIA.BusinessLayerProxy
Imports ZALDETIA.LoggingService
Imports System.Math

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "WindowInfo Object Definitions"

           ''' <summary>
           ''' Reads nothing from the window, so constructing it with Nothing succeeds and simply
           ''' stores Nothing; the only state besides the window is one flag/value pair.
           ''' </summary>
           Private Class WindowInfo_WNAIE304

               ''' <summary>
               ''' Kept exactly as passed in and exposed publicly, so code holding this object
               ''' reaches the live window through it rather than through a copy of its data.
               ''' </summary>
               Public oWindow As AWindow
			
               ''' <summary>
               ''' Starts True, and is the only way to tell that CF_ICAP299 has never been assigned,
               ''' because that field's own default is also a valid Boolean result.
               ''' </summary>
               Public CFNotSet_ICAP299 As Boolean = True
               ''' <summary>
               ''' Has no initializer, so it reads False until something assigns it; the paired flag
               ''' is what separates that default from an assigned False.
               ''' </summary>
               Public CF_ICAP299 As Boolean
			

               ''' <summary>
               ''' Only stores the window; the field initializers above run before this body, so the
               ''' pair is already True/False when it returns.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same layout as WindowInfo_WNAIE304 with its own ICAP299 pair, so a value set on one
           ''' holder does not affect any other holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE305

               Public oWindow As AWindow
			
               ''' <summary>
               ''' Initialized True independently of the matching flag in the other holders.
               ''' </summary>
               Public CFNotSet_ICAP299 As Boolean = True
               Public CF_ICAP299 As Boolean
			

               ''' <summary>
               ''' Does no lookup on the window, so it cannot fail on a Nothing argument.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Another window holder with a single ICAP299 pair and no values copied from the
           ''' window.
           ''' </summary>
           Private Class WindowInfo_WNAIE306

               Public oWindow As AWindow
			
               ''' <summary>
               ''' Flag and value start as True and False respectively, the same starting state as
               ''' the earlier ICAP299 holders.
               ''' </summary>
               Public CFNotSet_ICAP299 As Boolean = True
               Public CF_ICAP299 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same single-pair shape; only the window reference and the ICAP299 pair are stored.
           ''' </summary>
           Private Class WindowInfo_WNAIE307

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP299 As Boolean = True
               Public CF_ICAP299 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Last of the ICAP299 holders; it differs from the others only in its class name.
           ''' </summary>
           Private Class WindowInfo_WNAIE308

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP299 As Boolean = True
               Public CF_ICAP299 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Holds two independent flag/value pairs, so each name can be marked set without
           ''' affecting the other.
           ''' </summary>
           Private Class WindowInfo_WNAIE328

               Public oWindow As AWindow
			
               ''' <summary>
               ''' Starts True; clearing it says nothing about CFNotSet_ICAP48.
               ''' </summary>
               Public CFNotSet_A11I596C4 As Boolean = True
               Public CF_A11I596C4 As Boolean
               ''' <summary>
               ''' Second flag, also starting True, paired with CF_ICAP48 below.
               ''' </summary>
               Public CFNotSet_ICAP48 As Boolean = True
               Public CF_ICAP48 As Boolean
			

               ''' <summary>
               ''' Only stores the window; both pairs keep their initial True/False state.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' First of a run of holders that carry only a single ICAP328 pair alongside the window.
           ''' </summary>
           Private Class WindowInfo_WNAIE335

               Public oWindow As AWindow
			
               ''' <summary>
               ''' Starts True so an untouched holder can be told apart from one whose CF_ICAP328
               ''' was explicitly set to False.
               ''' </summary>
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               ''' <summary>
               ''' Stores the argument without checking it, so a Nothing window is accepted here.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same ICAP328 shape as WindowInfo_WNAIE335, each instance keeping its own pair.
           ''' </summary>
           Private Class WindowInfo_WNAIE336

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Single ICAP328 pair plus the window; nothing is read from the window.
           ''' </summary>
           Private Class WindowInfo_WNAIE337

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Identical layout; only the type name distinguishes it from its neighbours.
           ''' </summary>
           Private Class WindowInfo_WNAIE338

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Another ICAP328 holder with no copied window values.
           ''' </summary>
           Private Class WindowInfo_WNAIE339

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder; its pair starts as True/False like the others.
           ''' </summary>
           Private Class WindowInfo_WNAIE340

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder storing only the window and one pair.
           ''' </summary>
           Private Class WindowInfo_WNAIE341

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same single-pair layout as the preceding holders.
           ''' </summary>
           Private Class WindowInfo_WNAIE342

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder; constructing it performs no window access.
           ''' </summary>
           Private Class WindowInfo_WNAIE343

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder with the same initial True/False state.
           ''' </summary>
           Private Class WindowInfo_WNAIE345

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same shape; state is per instance, not shared between holder types.
           ''' </summary>
           Private Class WindowInfo_WNAIE346

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder storing only the window reference and one pair.
           ''' </summary>
           Private Class WindowInfo_WNAIE347

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder; nothing beyond the window reference is captured.
           ''' </summary>
           Private Class WindowInfo_WNAIE348

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same layout as the other ICAP328 holders.
           ''' </summary>
           Private Class WindowInfo_WNAIE349

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder; its constructor accepts Nothing without error.
           ''' </summary>
           Private Class WindowInfo_WNAIE350

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Single-pair holder like the ones above.
           ''' </summary>
           Private Class WindowInfo_WNAIE351

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder with the shared layout.
           ''' </summary>
           Private Class WindowInfo_WNAIE352

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder; the pair starts as not set.
           ''' </summary>
           Private Class WindowInfo_WNAIE353

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder, the last in this numeric run.
           ''' </summary>
           Private Class WindowInfo_WNAIE354

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Same ICAP328 layout, declared after the higher-numbered holders; declaration order
           ''' has no effect on behaviour.
           ''' </summary>
           Private Class WindowInfo_WNAIE329

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder identical in shape to WindowInfo_WNAIE329.
           ''' </summary>
           Private Class WindowInfo_WNAIE330

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder storing only the window and one pair.
           ''' </summary>
           Private Class WindowInfo_WNAIE331

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder; nothing is read from the window.
           ''' </summary>
           Private Class WindowInfo_WNAIE332

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' ICAP328 holder with the same initial state.
           ''' </summary>
           Private Class WindowInfo_WNAIE333

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Final ICAP328 holder; after it the holders start copying values from the window.
           ''' </summary>
           Private Class WindowInfo_WNAIE334

               Public oWindow As AWindow
			
               Public CFNotSet_ICAP328 As Boolean = True
               Public CF_ICAP328 As Boolean
			

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
				
               End Sub

           End Class

           ''' <summary>
           ''' Records the product type and four flag/value pairs, and finds two questions of the
           ''' Hardware group, storing their answers as strings when found.
           ''' </summary>
           Private Class WindowInfo_WNAIE552

               Public oWindow As AWindow
			
               ''' <summary>
               ''' Read once in InitOtherFields rather than on each use; left at the ProductTypes
               ''' default when the window is Nothing.
               ''' </summary>
               Public iPType As ProductTypes
			
               ''' <summary>
               ''' First of four independent pairs, each flag starting True and each value False.
               ''' </summary>
               Public CFNotSet_AcI621Cf As Boolean = True
               Public CF_AcI621Cf As Boolean
               Public CFNotSet_AcI621Csa As Boolean = True
               Public CF_AcI621Csa As Boolean
               Public CFNotSet_AcI532Cstkw As Boolean = True
               Public CF_AcI532Cstkw As Boolean
               Public CFNotSet_AcI532Cwstk As Boolean = True
               Public CF_AcI532Cwstk As Boolean
			
               ''' <summary>
               ''' Set only from this window's own groups; it stays Nothing when the window has no
               ''' group of that name, even if the question is later found on the parent.
               ''' </summary>
               Public Group1_Hardware As QuestionGroup
               ''' <summary>
               ''' Filled from the local group if possible, otherwise from the parent window's
               ''' lookup in InitQuestions1.
               ''' </summary>
               Public Q2_Hardware_Level40SecurityPackage As Question
               ''' <summary>
               ''' Stays Nothing when the question is not found anywhere; otherwise holds the
               ''' answer's backend name converted with CStr.
               ''' </summary>
               Public QV2_Hardware_Level40SecurityPackageAnswer As String
               ''' <summary>
               ''' Resolved the same way as Q2, but independently, so one question can come from the
               ''' local group and the other from the parent.
               ''' </summary>
               Public Q3_Hardware_PrepSlabforLatchPlate As Question
               Public QV3_Hardware_PrepSlabforLatchPlateAnswer As String
			

               ''' <summary>
               ''' Guards against a Nothing window, so the constructor can be called with Nothing
               ''' without failing here.
               ''' </summary>
               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   ' Copies the window's product type into the holder at construction time.
                   iPType =  Me.oWindow.ProductType
			
               End Sub

               ''' <summary>
               ''' Finds the two questions locally first and falls back to the parent window only
               ''' for those still Nothing, then reads answers only from questions that were found.
               ''' </summary>
               <JitInPKCaching()> _
			Private Sub InitQuestions1()
				
                   If oWindow Is Nothing Then Exit Sub

			
                   ' A window without a Hardware group leaves this Nothing, which skips the local
                   ' question lookups below.
                   Group1_Hardware = oWindow.QuestionGroups("Hardware")
                   ' Both question lookups depend on the group, so neither is attempted on a
                   ' Nothing group.
                   If Not Group1_Hardware Is Nothing Then
                       Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
                       Q3_Hardware_PrepSlabforLatchPlate = Group1_Hardware.Questions("Prep Slab for Latch Plate")
                   End If

                   ' Parent fallback runs only when a parent exists; a top-level window with no
                   ' local group leaves both questions and answers Nothing.
                   If Not oWindow.ParentWindow Is Nothing Then
                       ' One scratch group variable serves both parent lookups; it is never copied
                       ' into Group1_Hardware.
                       Dim tmpQG As QuestionGroup = Nothing
                       ' Example: if the local group has Level 40 Security Package but lacks Prep
                       ' Slab for Latch Plate, this branch is skipped and only the second lookup
                       ' reaches the parent.
                       If Q2_Hardware_Level40SecurityPackage Is Nothing Then
                           ' The question field itself is the last argument, and the Nothing test
                           ' below decides whether the parent lookup produced a usable question.
                           oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", tmpQG, Q2_Hardware_Level40SecurityPackage)
                       End If
                       If Q3_Hardware_PrepSlabforLatchPlate Is Nothing Then
                           oWindow.ParentWindow.FindQuestion("Hardware", "Prep Slab for Latch Plate", tmpQG, Q3_Hardware_PrepSlabforLatchPlate)
                       End If
                   End If

                   ' Answers are read only after both lookup stages, so an answer taken from a
                   ' parent-window question is stored the same way as a local one.
                   If Not Q2_Hardware_Level40SecurityPackage Is Nothing Then
                       ' CStr turns the backend name into the string stored here; the field is
                       ' untouched when the question is Nothing.
                       QV2_Hardware_Level40SecurityPackageAnswer = CStr(Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName)
                   End If
                   ' Checked separately, so a missing second question does not block the first
                   ' answer.
                   If Not Q3_Hardware_PrepSlabforLatchPlate Is Nothing Then
                       QV3_Hardware_PrepSlabforLatchPlateAnswer = CStr(Q3_Hardware_PrepSlabforLatchPlate.CurrentAnswerBackendName)
                   End If
			
               End Sub

               ''' <summary>
               ''' InitOtherFields runs first, then InitQuestions1; the two fill separate fields,
               ''' and each returns early on a Nothing window.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
                   InitQuestions1()
               End Sub

           End Class

           ''' <summary>
           ''' Records the window's SeriesID at construction and holds no flag pairs or questions.
           ''' </summary>
           Private Class WindowInfo_WNAIE1013

               Public oWindow As AWindow
			
               ''' <summary>
               ''' Zero when the window is Nothing, since InitOtherFields returns before assigning.
               ''' </summary>
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   ' Read once; later changes to the window's SeriesID are not reflected in this
                   ' field.
                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               ''' <summary>
               ''' Stores the window before calling InitOtherFields, which reads from that stored
               ''' field rather than from the argument.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' Same SeriesID holder as WindowInfo_WNAIE1013.
           ''' </summary>
           Private Class WindowInfo_WNAIE1027

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   ' Taken from the stored window at construction.
                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' Another SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1034

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   ' Left at zero if the window passed in was Nothing.
                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' Records series and base product type, two flag/value pairs, and the answer to the
           ''' Assembly question of the Unit Type group.
           ''' </summary>
           Private Class WindowInfo_WNAIE1006

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			
               ''' <summary>
               ''' Comes from BaseProductType, not ProductType as in WindowInfo_WNAIE552.
               ''' </summary>
               Public iBasePType As ProductTypes
			
               ''' <summary>
               ''' Starts True, separately from the isCallFrameWidth78 flag.
               ''' </summary>
               Public CFNotSet_isCallFrameWidth07 As Boolean = True
               Public CF_isCallFrameWidth07 As Boolean
               Public CFNotSet_isCallFrameWidth78 As Boolean = True
               Public CF_isCallFrameWidth78 As Boolean
			
               ''' <summary>
               ''' Holds the local Unit Type group only; it remains Nothing when the question is
               ''' found through the parent.
               ''' </summary>
               Public Group1_UnitType As QuestionGroup
               Public Q2_UnitType_Assembly As Question
               ''' <summary>
               ''' Nothing unless the Assembly question was found locally or on the parent window.
               ''' </summary>
               Public QV2_UnitType_AssemblyAnswer As String
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
                   ' Both values are read in one pass after the Nothing check, so they are either
                   ' both copied or both left at defaults.
                   iBasePType =  Me.oWindow.BaseProductType
			
               End Sub

               ''' <summary>
               ''' Single-question version of the lookup in WindowInfo_WNAIE552: local group first,
               ''' then the parent window, then the answer.
               ''' </summary>
               <JitInPKCaching()> _
			Private Sub InitQuestions1()
				
                   If oWindow Is Nothing Then Exit Sub

			
                   Group1_UnitType = oWindow.QuestionGroups("Unit Type")
                   ' Skips the local question lookup when the window has no Unit Type group.
                   If Not Group1_UnitType Is Nothing Then
                       Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
                   End If

                   ' With no local question and no parent, the answer field stays Nothing.
                   If Not oWindow.ParentWindow Is Nothing Then
                       Dim tmpQG As QuestionGroup = Nothing
                       If Q2_UnitType_Assembly Is Nothing Then
                           oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", tmpQG, Q2_UnitType_Assembly)
                       End If
                   End If

                   ' Reads the answer only when the question reference is non-Nothing after both
                   ' lookup stages.
                   If Not Q2_UnitType_Assembly Is Nothing Then
                       QV2_UnitType_AssemblyAnswer = CStr(Q2_UnitType_Assembly.CurrentAnswerBackendName)
                   End If
			
               End Sub

               ''' <summary>
               ''' Window is stored first because both initializers read it from the field.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
                   InitQuestions1()
               End Sub

           End Class

           ''' <summary>
           ''' Same fields and lookup as WindowInfo_WNAIE1006, kept as a separate type with its own
           ''' state.
           ''' </summary>
           Private Class WindowInfo_WNAIE1009

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			
               Public iBasePType As ProductTypes
			
               Public CFNotSet_isCallFrameWidth07 As Boolean = True
               Public CF_isCallFrameWidth07 As Boolean
               Public CFNotSet_isCallFrameWidth78 As Boolean = True
               Public CF_isCallFrameWidth78 As Boolean
			
               Public Group1_UnitType As QuestionGroup
               Public Q2_UnitType_Assembly As Question
               Public QV2_UnitType_AssemblyAnswer As String
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
                   ' Base product type, read together with SeriesID.
                   iBasePType =  Me.oWindow.BaseProductType
			
               End Sub

               ''' <summary>
               ''' Resolves Unit Type/Assembly locally, then through the parent window if still not
               ''' found.
               ''' </summary>
               <JitInPKCaching()> _
			Private Sub InitQuestions1()
				
                   If oWindow Is Nothing Then Exit Sub

			
                   Group1_UnitType = oWindow.QuestionGroups("Unit Type")
                   If Not Group1_UnitType Is Nothing Then
                       Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
                   End If

                   ' Parent fallback runs only if the local lookup left the question Nothing.
                   If Not oWindow.ParentWindow Is Nothing Then
                       Dim tmpQG As QuestionGroup = Nothing
                       If Q2_UnitType_Assembly Is Nothing Then
                           oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", tmpQG, Q2_UnitType_Assembly)
                       End If
                   End If

                   ' Without a found question this field keeps its Nothing default.
                   If Not Q2_UnitType_Assembly Is Nothing Then
                       QV2_UnitType_AssemblyAnswer = CStr(Q2_UnitType_Assembly.CurrentAnswerBackendName)
                   End If
			
               End Sub

               ''' <summary>
               ''' Calls InitOtherFields before InitQuestions1, as in the other question-bearing
               ''' holders.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
                   InitQuestions1()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1012

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder with the same Nothing handling.
           ''' </summary>
           Private Class WindowInfo_WNAIE1033

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' Records SeriesID and the answer to the Door Model question of the Garden group.
           ''' </summary>
           Private Class WindowInfo_WNAIE1016

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			
               Public Group1_Garden As QuestionGroup
               Public Q2_Garden_DoorModel As Question
               ''' <summary>
               ''' Nothing when neither this window nor its parent yields the question.
               ''' </summary>
               Public QV2_Garden_DoorModelAnswer As String
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               ''' <summary>
               ''' Same two-stage lookup as the other holders, for the Garden group's Door Model
               ''' question.
               ''' </summary>
               <JitInPKCaching()> _
			Private Sub InitQuestions1()
				
                   If oWindow Is Nothing Then Exit Sub

			
                   ' A window with no Garden group sends the lookup straight to the parent, if
                   ' there is one.
                   Group1_Garden = oWindow.QuestionGroups("Garden")
                   If Not Group1_Garden Is Nothing Then
                       Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
                   End If

                   If Not oWindow.ParentWindow Is Nothing Then
                       Dim tmpQG As QuestionGroup = Nothing
                       If Q2_Garden_DoorModel Is Nothing Then
                           ' Only reached when the local lookup left the question Nothing and a
                           ' parent exists.
                           oWindow.ParentWindow.FindQuestion("Garden", "Door Model", tmpQG, Q2_Garden_DoorModel)
                       End If
                   End If

                   If Not Q2_Garden_DoorModel Is Nothing Then
                       ' Stores the backend name of the current answer as a string.
                       QV2_Garden_DoorModelAnswer = CStr(Q2_Garden_DoorModel.CurrentAnswerBackendName)
                   End If
			
               End Sub

               ''' <summary>
               ''' Stores the window before running the two initializers in order.
               ''' </summary>
               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
                   InitQuestions1()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1020

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder; zero series on a Nothing window.
           ''' </summary>
           Private Class WindowInfo_WNAIE1023

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1004

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1011

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1010

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1030

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1014

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder.
           ''' </summary>
           Private Class WindowInfo_WNAIE1025

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           ''' <summary>
           ''' SeriesID-only holder, the last complete one in this region.
           ''' </summary>
           Private Class WindowInfo_WNAIE1007

               Public oWindow As AWindow
			
               Public iSeriesID As Int32
			

               <JitInPKCaching()> _
			Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID =  Me.oWindow.SeriesID
			
               End Sub

               <JitInPKCaching()> _
               Public Sub New(oWindow As AWindow)
                   Me.oWindow = oWindow
                   InitOtherFields()
               End Sub

           End Class

           Partial Private Class WindowInfo_WNAIE1032

               ''' <summary>
               ''' Must be assigned before InitOtherFields runs, since that method reads the window
               ''' from this field.
               ''' </summary>
               Public oWindow As AWindow
			
               ''' <summary>
               ''' Stays zero until InitOtherFields runs with a non-Nothing window.
               ''' </summary>
               Public iSeriesID As Int32
			

               ''' <summary>
               ''' Copies SeriesID from the stored window, returning without change when that window
               ''' is Nothing.
               ''' </summary>
               <JitInPKCaching()> _
               Private Sub InitOtherFields()
				
                   If oWindow Is Nothing Then Exit Sub

                   iSeriesID = Me.oWindow.SeriesID

               End Sub

           End Class

#End Region

   End Class
