' Decides, for one assembly instruction, whether it should stay visible, by routing the request on
' its numeric instruction ID to a per-ID filtering routine. The only entry point is the overridden
' CSAssemblyInstructionFiltering. It first drops out early when no source window is given, then
' runs one Select Case whose branches each forward the window, assembly ID and instruction ID
' unchanged to the routine named after that ID. Whatever that routine returns becomes the answer.
' IDs with no branch keep the starting value True, so an instruction is only hidden when a
' matching routine says so.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports ZALDETIA.Debug.PK
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLogicLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Foundation
Imports ZALDETIA.DataServices
Imports WeltaRia
Imports System.Math
Imports System.Drawing

Imports PKCollections = ZALDETIA.Foundation.Utility.PK.Collections
Imports BASEOBJECT = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKBaseObject
Imports ANLTASK_ANL = ZALDETIA.Foundation.Utility.PK.TypeUtils.Analysis_TASK_ANL
Imports ANLTASK = ZALDETIA.Foundation.Utility.PK.TypeUtils.Analysis_TASK
Imports DICTIONARY = ZALDETIA.Foundation.Utility.PK.TypeUtils.FrameworkProperties_DICTIONARY
Imports DIC = ZALDETIA.Foundation.Utility.PK.TypeUtils.DiscreteChoices_DIC
Imports PKCOMMANDBARSHARED = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKDisplaySharedObject
Imports PKCMDMGR_DUM = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCmdMgr_DUMMY
Imports PKCMDMGR = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCmdMgr
Imports PKCMDBAR_DUM = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCommandBar_DUMMY
Imports PKCMDBAR = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCommandBar
Imports PKCMDBAR_MDI = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKMDIContainer
Imports PKCMDBAR_ITM = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCommandBar_ITEM
Imports PKCMDBAR_BUT = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCommandBar_BUTTON
Imports PKCMDBAR_BNP = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKCommandBar_BUTTONPOPUP
Imports PKMSGBOX = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKMsgBox
Imports CON = ZALDETIA.Foundation.Utility.PK.TypeUtils.SystemConstants
Imports MODELOBJECT = ZALDETIA.Foundation.Utility.PK.TypeUtils.PKModelObject

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

#Region " CS_BillOfMaterials Overrides "
#Region " Command Bar Management "

#Region " Case 524 - blank "

    ''' <summary>
    ''' Returns True to keep the instruction and False to drop it. Callers get True without any
    ''' per-ID routine running in two cases: SourceWindow is Nothing, or InstructionID matches none
    ''' of the Case labels. AssemblyID is never inspected here; it is passed through untouched, so
    ''' zero, negative or unknown assembly IDs reach the per-ID routines exactly as given. At most
    ''' one per-ID routine runs per call, because a Select Case executes only the first branch whose
    ''' label equals the tested value.
    ''' </summary>
    Public Overrides Function CSAssemblyInstructionFiltering(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        ' default return value should just keep the instruction.
        Dim DisplayThisOne As Boolean = True

        ' Guard before any dispatch, so from this method no per-ID routine is ever handed a
        ' Nothing window. Example: SourceWindow Nothing with InstructionID 524 returns True at
        ' once, and CSAssemblyInstructionFiltering_Case524 is not called.
        If SourceWindow Is Nothing Then
            Return DisplayThisOne
        End If

        ' Each Case is one exact Integer constant with no ranges or Case Else, so an ID such as 1
        ' or -5 matches nothing, leaves the Select without running any code, and the method
        ' returns True. The labels are not in numeric order; search for the value itself when
        ' looking for an ID. If the same value were ever listed twice, only the earlier branch
        ' could run, because the first matching label wins.
        Select Case InstructionID

            ' Example trace: a non-Nothing window with AssemblyID 7 and InstructionID 524 lands
            ' here, calls CSAssemblyInstructionFiltering_Case524 with 7 and 524, and whatever it
            ' returns replaces the True default and is returned unchanged.
            Case 524
                DisplayThisOne = CSAssemblyInstructionFiltering_Case524(SourceWindow, AssemblyID, InstructionID)

            ' The routine's result overwrites DisplayThisOne outright rather than being combined
            ' with the default, so a False from CSAssemblyInstructionFiltering_Case485 hides
            ' instruction 485 even though the method started from True.
            Case 485
                DisplayThisOne = CSAssemblyInstructionFiltering_Case485(SourceWindow, AssemblyID, InstructionID)

            Case 486
                DisplayThisOne = CSAssemblyInstructionFiltering_Case486(SourceWindow, AssemblyID, InstructionID)

            Case 487
                DisplayThisOne = CSAssemblyInstructionFiltering_Case487(SourceWindow, AssemblyID, InstructionID)

            Case 626
                DisplayThisOne = CSAssemblyInstructionFiltering_Case626(SourceWindow, AssemblyID, InstructionID)

            Case 627
                DisplayThisOne = CSAssemblyInstructionFiltering_Case627(SourceWindow, AssemblyID, InstructionID)

            ' The per-ID routine receives the same InstructionID it was matched on, so in this
            ' branch the third argument is always 23; the routine's own name and its argument
            ' carry the same number.
            Case 23
                DisplayThisOne = CSAssemblyInstructionFiltering_Case23(SourceWindow, AssemblyID, InstructionID)

            Case 676
                DisplayThisOne = CSAssemblyInstructionFiltering_Case676(SourceWindow, AssemblyID, InstructionID)

            Case 209
                DisplayThisOne = CSAssemblyInstructionFiltering_Case209(SourceWindow, AssemblyID, InstructionID)

            Case 211
                DisplayThisOne = CSAssemblyInstructionFiltering_Case211(SourceWindow, AssemblyID, InstructionID)

            Case 210
                DisplayThisOne = CSAssemblyInstructionFiltering_Case210(SourceWindow, AssemblyID, InstructionID)

            Case 726
                DisplayThisOne = CSAssemblyInstructionFiltering_Case726(SourceWindow, AssemblyID, InstructionID)

            Case 727
                DisplayThisOne = CSAssemblyInstructionFiltering_Case727(SourceWindow, AssemblyID, InstructionID)

            Case 728
                DisplayThisOne = CSAssemblyInstructionFiltering_Case728(SourceWindow, AssemblyID, InstructionID)

            Case 547
                DisplayThisOne = CSAssemblyInstructionFiltering_Case547(SourceWindow, AssemblyID, InstructionID)

            Case 548
                DisplayThisOne = CSAssemblyInstructionFiltering_Case548(SourceWindow, AssemblyID, InstructionID)

            Case 223
                DisplayThisOne = CSAssemblyInstructionFiltering_Case223(SourceWindow, AssemblyID, InstructionID)

            Case 222
                DisplayThisOne = CSAssemblyInstructionFiltering_Case222(SourceWindow, AssemblyID, InstructionID)

            Case 432
                DisplayThisOne = CSAssemblyInstructionFiltering_Case432(SourceWindow, AssemblyID, InstructionID)

            Case 239
                DisplayThisOne = CSAssemblyInstructionFiltering_Case239(SourceWindow, AssemblyID, InstructionID)

            Case 540
                DisplayThisOne = CSAssemblyInstructionFiltering_Case540(SourceWindow, AssemblyID, InstructionID)

            Case 262
                DisplayThisOne = CSAssemblyInstructionFiltering_Case262(SourceWindow, AssemblyID, InstructionID)

            Case 479
                DisplayThisOne = CSAssemblyInstructionFiltering_Case479(SourceWindow, AssemblyID, InstructionID)

            Case 476
                DisplayThisOne = CSAssemblyInstructionFiltering_Case476(SourceWindow, AssemblyID, InstructionID)

            Case 663
                DisplayThisOne = CSAssemblyInstructionFiltering_Case663(SourceWindow, AssemblyID, InstructionID)

            Case 475
                DisplayThisOne = CSAssemblyInstructionFiltering_Case475(SourceWindow, AssemblyID, InstructionID)

            Case 302
                DisplayThisOne = CSAssemblyInstructionFiltering_Case302(SourceWindow, AssemblyID, InstructionID)

            Case 827
                DisplayThisOne = CSAssemblyInstructionFiltering_Case827(SourceWindow, AssemblyID, InstructionID)

            ' Adding a branch means adding both the Case label and a routine with the matching
            ' name and a three-argument signature; a label whose routine cannot be resolved stops
            ' the build rather than failing at run time.
            Case 1048
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1048(SourceWindow, AssemblyID, InstructionID)

            Case 409
                DisplayThisOne = CSAssemblyInstructionFiltering_Case409(SourceWindow, AssemblyID, InstructionID)

            Case 1068
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1068(SourceWindow, AssemblyID, InstructionID)

            Case 1067
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1067(SourceWindow, AssemblyID, InstructionID)

            Case 1065
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1065(SourceWindow, AssemblyID, InstructionID)

            Case 1074
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1074(SourceWindow, AssemblyID, InstructionID)

            Case 1072
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1072(SourceWindow, AssemblyID, InstructionID)

            Case 1079
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1079(SourceWindow, AssemblyID, InstructionID)

            Case 1077
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1077(SourceWindow, AssemblyID, InstructionID)

            Case 1069
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1069(SourceWindow, AssemblyID, InstructionID)

            Case 1081
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1081(SourceWindow, AssemblyID, InstructionID)

            Case 1066
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1066(SourceWindow, AssemblyID, InstructionID)

            Case 1075
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1075(SourceWindow, AssemblyID, InstructionID)

            Case 1073
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1073(SourceWindow, AssemblyID, InstructionID)

            Case 1080
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1080(SourceWindow, AssemblyID, InstructionID)

            Case 1078
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1078(SourceWindow, AssemblyID, InstructionID)

            Case 1076
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1076(SourceWindow, AssemblyID, InstructionID)

            Case 1070
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1070(SourceWindow, AssemblyID, InstructionID)

            Case 1071
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1071(SourceWindow, AssemblyID, InstructionID)

            Case 734
                DisplayThisOne = CSAssemblyInstructionFiltering_Case734(SourceWindow, AssemblyID, InstructionID)

            Case 733
                DisplayThisOne = CSAssemblyInstructionFiltering_Case733(SourceWindow, AssemblyID, InstructionID)

            Case 655
                DisplayThisOne = CSAssemblyInstructionFiltering_Case655(SourceWindow, AssemblyID, InstructionID)

            Case 220
                DisplayThisOne = CSAssemblyInstructionFiltering_Case220(SourceWindow, AssemblyID, InstructionID)

            Case 221
                DisplayThisOne = CSAssemblyInstructionFiltering_Case221(SourceWindow, AssemblyID, InstructionID)

            Case 571
                DisplayThisOne = CSAssemblyInstructionFiltering_Case571(SourceWindow, AssemblyID, InstructionID)

            Case 677
                DisplayThisOne = CSAssemblyInstructionFiltering_Case677(SourceWindow, AssemblyID, InstructionID)

            Case 1050
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1050(SourceWindow, AssemblyID, InstructionID)

            Case 1051
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1051(SourceWindow, AssemblyID, InstructionID)

            Case 200
                DisplayThisOne = CSAssemblyInstructionFiltering_Case200(SourceWindow, AssemblyID, InstructionID)

            Case 1037
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1037(SourceWindow, AssemblyID, InstructionID)

            Case 541
                DisplayThisOne = CSAssemblyInstructionFiltering_Case541(SourceWindow, AssemblyID, InstructionID)

            Case 716
                DisplayThisOne = CSAssemblyInstructionFiltering_Case716(SourceWindow, AssemblyID, InstructionID)

            Case 669
                DisplayThisOne = CSAssemblyInstructionFiltering_Case669(SourceWindow, AssemblyID, InstructionID)

            Case 427
                DisplayThisOne = CSAssemblyInstructionFiltering_Case427(SourceWindow, AssemblyID, InstructionID)

            Case 258
                DisplayThisOne = CSAssemblyInstructionFiltering_Case258(SourceWindow, AssemblyID, InstructionID)

            Case 538
                DisplayThisOne = CSAssemblyInstructionFiltering_Case538(SourceWindow, AssemblyID, InstructionID)

            Case 263
                DisplayThisOne = CSAssemblyInstructionFiltering_Case263(SourceWindow, AssemblyID, InstructionID)

            Case 265
                DisplayThisOne = CSAssemblyInstructionFiltering_Case265(SourceWindow, AssemblyID, InstructionID)

            Case 22
                DisplayThisOne = CSAssemblyInstructionFiltering_Case22(SourceWindow, AssemblyID, InstructionID)

            ' Single-digit and double-digit IDs such as 16 sit among the larger ones; the position
            ' in the list has no effect, only the exact value matters, so an InstructionID of 16
            ' reaches CSAssemblyInstructionFiltering_Case16 no matter where this branch is placed.
            Case 16
                DisplayThisOne = CSAssemblyInstructionFiltering_Case16(SourceWindow, AssemblyID, InstructionID)

            Case 244
                DisplayThisOne = CSAssemblyInstructionFiltering_Case244(SourceWindow, AssemblyID, InstructionID)

            Case 203
                DisplayThisOne = CSAssemblyInstructionFiltering_Case203(SourceWindow, AssemblyID, InstructionID)

            Case 513
                DisplayThisOne = CSAssemblyInstructionFiltering_Case513(SourceWindow, AssemblyID, InstructionID)

            Case 509
                DisplayThisOne = CSAssemblyInstructionFiltering_Case509(SourceWindow, AssemblyID, InstructionID)

            Case 514
                DisplayThisOne = CSAssemblyInstructionFiltering_Case514(SourceWindow, AssemblyID, InstructionID)

            Case 510
                DisplayThisOne = CSAssemblyInstructionFiltering_Case510(SourceWindow, AssemblyID, InstructionID)

            Case 515
                DisplayThisOne = CSAssemblyInstructionFiltering_Case515(SourceWindow, AssemblyID, InstructionID)

            Case 511
                DisplayThisOne = CSAssemblyInstructionFiltering_Case511(SourceWindow, AssemblyID, InstructionID)

            Case 516
                DisplayThisOne = CSAssemblyInstructionFiltering_Case516(SourceWindow, AssemblyID, InstructionID)

            Case 512
                DisplayThisOne = CSAssemblyInstructionFiltering_Case512(SourceWindow, AssemblyID, InstructionID)

            Case 13
                DisplayThisOne = CSAssemblyInstructionFiltering_Case13(SourceWindow, AssemblyID, InstructionID)

            Case 27
                DisplayThisOne = CSAssemblyInstructionFiltering_Case27(SourceWindow, AssemblyID, InstructionID)

            Case 14
                DisplayThisOne = CSAssemblyInstructionFiltering_Case14(SourceWindow, AssemblyID, InstructionID)

            Case 467
                DisplayThisOne = CSAssemblyInstructionFiltering_Case467(SourceWindow, AssemblyID, InstructionID)

            Case 577
                DisplayThisOne = CSAssemblyInstructionFiltering_Case577(SourceWindow, AssemblyID, InstructionID)

            Case 576
                DisplayThisOne = CSAssemblyInstructionFiltering_Case576(SourceWindow, AssemblyID, InstructionID)

            Case 250
                DisplayThisOne = CSAssemblyInstructionFiltering_Case250(SourceWindow, AssemblyID, InstructionID)

            Case 469
                DisplayThisOne = CSAssemblyInstructionFiltering_Case469(SourceWindow, AssemblyID, InstructionID)

            Case 575
                DisplayThisOne = CSAssemblyInstructionFiltering_Case575(SourceWindow, AssemblyID, InstructionID)

            Case 1134
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1134(SourceWindow, AssemblyID, InstructionID)

            Case 775
                DisplayThisOne = CSAssemblyInstructionFiltering_Case775(SourceWindow, AssemblyID, InstructionID)

            Case 1136
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1136(SourceWindow, AssemblyID, InstructionID)

            Case 871
                DisplayThisOne = CSAssemblyInstructionFiltering_Case871(SourceWindow, AssemblyID, InstructionID)

            Case 1049
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1049(SourceWindow, AssemblyID, InstructionID)

            Case 473
                DisplayThisOne = CSAssemblyInstructionFiltering_Case473(SourceWindow, AssemblyID, InstructionID)

            Case 688
                DisplayThisOne = CSAssemblyInstructionFiltering_Case688(SourceWindow, AssemblyID, InstructionID)

            Case 578
                DisplayThisOne = CSAssemblyInstructionFiltering_Case578(SourceWindow, AssemblyID, InstructionID)

            Case 26
                DisplayThisOne = CSAssemblyInstructionFiltering_Case26(SourceWindow, AssemblyID, InstructionID)

            Case 471
                DisplayThisOne = CSAssemblyInstructionFiltering_Case471(SourceWindow, AssemblyID, InstructionID)

            Case 574
                DisplayThisOne = CSAssemblyInstructionFiltering_Case574(SourceWindow, AssemblyID, InstructionID)

            Case 480
                DisplayThisOne = CSAssemblyInstructionFiltering_Case480(SourceWindow, AssemblyID, InstructionID)

            Case 872
                DisplayThisOne = CSAssemblyInstructionFiltering_Case872(SourceWindow, AssemblyID, InstructionID)

            Case 470
                DisplayThisOne = CSAssemblyInstructionFiltering_Case470(SourceWindow, AssemblyID, InstructionID)

            Case 251
                DisplayThisOne = CSAssemblyInstructionFiltering_Case251(SourceWindow, AssemblyID, InstructionID)

            Case 256
                DisplayThisOne = CSAssemblyInstructionFiltering_Case256(SourceWindow, AssemblyID, InstructionID)

            Case 590
                DisplayThisOne = CSAssemblyInstructionFiltering_Case590(SourceWindow, AssemblyID, InstructionID)

            Case 253
                DisplayThisOne = CSAssemblyInstructionFiltering_Case253(SourceWindow, AssemblyID, InstructionID)

            Case 868
                DisplayThisOne = CSAssemblyInstructionFiltering_Case868(SourceWindow, AssemblyID, InstructionID)

            Case 252
                DisplayThisOne = CSAssemblyInstructionFiltering_Case252(SourceWindow, AssemblyID, InstructionID)

            Case 896
                DisplayThisOne = CSAssemblyInstructionFiltering_Case896(SourceWindow, AssemblyID, InstructionID)

            Case 780
                DisplayThisOne = CSAssemblyInstructionFiltering_Case780(SourceWindow, AssemblyID, InstructionID)

            Case 781
                DisplayThisOne = CSAssemblyInstructionFiltering_Case781(SourceWindow, AssemblyID, InstructionID)

            Case 254
                DisplayThisOne = CSAssemblyInstructionFiltering_Case254(SourceWindow, AssemblyID, InstructionID)

            Case 255
                DisplayThisOne = CSAssemblyInstructionFiltering_Case255(SourceWindow, AssemblyID, InstructionID)

            Case 870
                DisplayThisOne = CSAssemblyInstructionFiltering_Case870(SourceWindow, AssemblyID, InstructionID)

            Case 1044
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1044(SourceWindow, AssemblyID, InstructionID)

            Case 894
                DisplayThisOne = CSAssemblyInstructionFiltering_Case894(SourceWindow, AssemblyID, InstructionID)

            Case 895
                DisplayThisOne = CSAssemblyInstructionFiltering_Case895(SourceWindow, AssemblyID, InstructionID)

            Case 869
                DisplayThisOne = CSAssemblyInstructionFiltering_Case869(SourceWindow, AssemblyID, InstructionID)

            Case 678
                DisplayThisOne = CSAssemblyInstructionFiltering_Case678(SourceWindow, AssemblyID, InstructionID)

            Case 953
                DisplayThisOne = CSAssemblyInstructionFiltering_Case953(SourceWindow, AssemblyID, InstructionID)

            Case 952
                DisplayThisOne = CSAssemblyInstructionFiltering_Case952(SourceWindow, AssemblyID, InstructionID)

            Case 954
                DisplayThisOne = CSAssemblyInstructionFiltering_Case954(SourceWindow, AssemblyID, InstructionID)

            Case 537
                DisplayThisOne = CSAssemblyInstructionFiltering_Case537(SourceWindow, AssemblyID, InstructionID)

            Case 1002
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1002(SourceWindow, AssemblyID, InstructionID)

            Case 648
                DisplayThisOne = CSAssemblyInstructionFiltering_Case648(SourceWindow, AssemblyID, InstructionID)

            Case 28
                DisplayThisOne = CSAssemblyInstructionFiltering_Case28(SourceWindow, AssemblyID, InstructionID)

            Case 654
                DisplayThisOne = CSAssemblyInstructionFiltering_Case654(SourceWindow, AssemblyID, InstructionID)

            Case 428
                DisplayThisOne = CSAssemblyInstructionFiltering_Case428(SourceWindow, AssemblyID, InstructionID)

            Case 703
                DisplayThisOne = CSAssemblyInstructionFiltering_Case703(SourceWindow, AssemblyID, InstructionID)

            Case 721
                DisplayThisOne = CSAssemblyInstructionFiltering_Case721(SourceWindow, AssemblyID, InstructionID)

            Case 722
                DisplayThisOne = CSAssemblyInstructionFiltering_Case722(SourceWindow, AssemblyID, InstructionID)

            Case 723
                DisplayThisOne = CSAssemblyInstructionFiltering_Case723(SourceWindow, AssemblyID, InstructionID)

            Case 724
                DisplayThisOne = CSAssemblyInstructionFiltering_Case724(SourceWindow, AssemblyID, InstructionID)

            Case 442
                DisplayThisOne = CSAssemblyInstructionFiltering_Case442(SourceWindow, AssemblyID, InstructionID)

            Case 702
                DisplayThisOne = CSAssemblyInstructionFiltering_Case702(SourceWindow, AssemblyID, InstructionID)

            Case 717
                DisplayThisOne = CSAssemblyInstructionFiltering_Case717(SourceWindow, AssemblyID, InstructionID)

            Case 718
                DisplayThisOne = CSAssemblyInstructionFiltering_Case718(SourceWindow, AssemblyID, InstructionID)

            Case 719
                DisplayThisOne = CSAssemblyInstructionFiltering_Case719(SourceWindow, AssemblyID, InstructionID)

            Case 720
                DisplayThisOne = CSAssemblyInstructionFiltering_Case720(SourceWindow, AssemblyID, InstructionID)

            Case 257
                DisplayThisOne = CSAssemblyInstructionFiltering_Case257(SourceWindow, AssemblyID, InstructionID)

            Case 539
                DisplayThisOne = CSAssemblyInstructionFiltering_Case539(SourceWindow, AssemblyID, InstructionID)

            Case 264
                DisplayThisOne = CSAssemblyInstructionFiltering_Case264(SourceWindow, AssemblyID, InstructionID)

            Case 266
                DisplayThisOne = CSAssemblyInstructionFiltering_Case266(SourceWindow, AssemblyID, InstructionID)

            Case 709
                DisplayThisOne = CSAssemblyInstructionFiltering_Case709(SourceWindow, AssemblyID, InstructionID)

            Case 186
                DisplayThisOne = CSAssemblyInstructionFiltering_Case186(SourceWindow, AssemblyID, InstructionID)

            ' IDs 48 through 61 appear here as a run, but 48 is listed before 56 to 61 and 49 to
            ' 55 come after; any InstructionID from 48 to 61 still reaches its own routine because
            ' each label matches one value only.
            Case 48
                DisplayThisOne = CSAssemblyInstructionFiltering_Case48(SourceWindow, AssemblyID, InstructionID)

            Case 56
                DisplayThisOne = CSAssemblyInstructionFiltering_Case56(SourceWindow, AssemblyID, InstructionID)

            Case 57
                DisplayThisOne = CSAssemblyInstructionFiltering_Case57(SourceWindow, AssemblyID, InstructionID)

            Case 58
                DisplayThisOne = CSAssemblyInstructionFiltering_Case58(SourceWindow, AssemblyID, InstructionID)

            Case 59
                DisplayThisOne = CSAssemblyInstructionFiltering_Case59(SourceWindow, AssemblyID, InstructionID)

            Case 60
                DisplayThisOne = CSAssemblyInstructionFiltering_Case60(SourceWindow, AssemblyID, InstructionID)

            Case 61
                DisplayThisOne = CSAssemblyInstructionFiltering_Case61(SourceWindow, AssemblyID, InstructionID)

            Case 49
                DisplayThisOne = CSAssemblyInstructionFiltering_Case49(SourceWindow, AssemblyID, InstructionID)

            Case 50
                DisplayThisOne = CSAssemblyInstructionFiltering_Case50(SourceWindow, AssemblyID, InstructionID)

            Case 51
                DisplayThisOne = CSAssemblyInstructionFiltering_Case51(SourceWindow, AssemblyID, InstructionID)

            Case 52
                DisplayThisOne = CSAssemblyInstructionFiltering_Case52(SourceWindow, AssemblyID, InstructionID)

            Case 53
                DisplayThisOne = CSAssemblyInstructionFiltering_Case53(SourceWindow, AssemblyID, InstructionID)

            Case 54
                DisplayThisOne = CSAssemblyInstructionFiltering_Case54(SourceWindow, AssemblyID, InstructionID)

            Case 55
                DisplayThisOne = CSAssemblyInstructionFiltering_Case55(SourceWindow, AssemblyID, InstructionID)

            ' Example: InstructionID 366 is not in this block of 355 to 383 labels, so a call with
            ' 366 goes through the whole Select without a match and returns True without calling
            ' any per-ID routine.
            Case 355
                DisplayThisOne = CSAssemblyInstructionFiltering_Case355(SourceWindow, AssemblyID, InstructionID)

            Case 362
                DisplayThisOne = CSAssemblyInstructionFiltering_Case362(SourceWindow, AssemblyID, InstructionID)

            Case 363
                DisplayThisOne = CSAssemblyInstructionFiltering_Case363(SourceWindow, AssemblyID, InstructionID)

            Case 364
                DisplayThisOne = CSAssemblyInstructionFiltering_Case364(SourceWindow, AssemblyID, InstructionID)

            Case 365
                DisplayThisOne = CSAssemblyInstructionFiltering_Case365(SourceWindow, AssemblyID, InstructionID)

            Case 367
                DisplayThisOne = CSAssemblyInstructionFiltering_Case367(SourceWindow, AssemblyID, InstructionID)

            Case 368
                DisplayThisOne = CSAssemblyInstructionFiltering_Case368(SourceWindow, AssemblyID, InstructionID)

            ' Branches 370 and 369 are listed out of order; swapping or reordering them would not
            ' change any result, since 369 can only match the 369 label and 370 only the 370
            ' label.
            Case 370
                DisplayThisOne = CSAssemblyInstructionFiltering_Case370(SourceWindow, AssemblyID, InstructionID)

            Case 369
                DisplayThisOne = CSAssemblyInstructionFiltering_Case369(SourceWindow, AssemblyID, InstructionID)

            Case 371
                DisplayThisOne = CSAssemblyInstructionFiltering_Case371(SourceWindow, AssemblyID, InstructionID)

            Case 372
                DisplayThisOne = CSAssemblyInstructionFiltering_Case372(SourceWindow, AssemblyID, InstructionID)

            Case 373
                DisplayThisOne = CSAssemblyInstructionFiltering_Case373(SourceWindow, AssemblyID, InstructionID)

            Case 374
                DisplayThisOne = CSAssemblyInstructionFiltering_Case374(SourceWindow, AssemblyID, InstructionID)

            Case 375
                DisplayThisOne = CSAssemblyInstructionFiltering_Case375(SourceWindow, AssemblyID, InstructionID)

            Case 376
                DisplayThisOne = CSAssemblyInstructionFiltering_Case376(SourceWindow, AssemblyID, InstructionID)

            Case 377
                DisplayThisOne = CSAssemblyInstructionFiltering_Case377(SourceWindow, AssemblyID, InstructionID)

            Case 378
                DisplayThisOne = CSAssemblyInstructionFiltering_Case378(SourceWindow, AssemblyID, InstructionID)

            Case 382
                DisplayThisOne = CSAssemblyInstructionFiltering_Case382(SourceWindow, AssemblyID, InstructionID)

            Case 380
                DisplayThisOne = CSAssemblyInstructionFiltering_Case380(SourceWindow, AssemblyID, InstructionID)

            Case 381
                DisplayThisOne = CSAssemblyInstructionFiltering_Case381(SourceWindow, AssemblyID, InstructionID)

            Case 356
                DisplayThisOne = CSAssemblyInstructionFiltering_Case356(SourceWindow, AssemblyID, InstructionID)

            Case 357
                DisplayThisOne = CSAssemblyInstructionFiltering_Case357(SourceWindow, AssemblyID, InstructionID)

            Case 358
                DisplayThisOne = CSAssemblyInstructionFiltering_Case358(SourceWindow, AssemblyID, InstructionID)

            Case 359
                DisplayThisOne = CSAssemblyInstructionFiltering_Case359(SourceWindow, AssemblyID, InstructionID)

            Case 360
                DisplayThisOne = CSAssemblyInstructionFiltering_Case360(SourceWindow, AssemblyID, InstructionID)

            Case 361
                DisplayThisOne = CSAssemblyInstructionFiltering_Case361(SourceWindow, AssemblyID, InstructionID)

            Case 383
                DisplayThisOne = CSAssemblyInstructionFiltering_Case383(SourceWindow, AssemblyID, InstructionID)

            Case 390
                DisplayThisOne = CSAssemblyInstructionFiltering_Case390(SourceWindow, AssemblyID, InstructionID)

            Case 391
                DisplayThisOne = CSAssemblyInstructionFiltering_Case391(SourceWindow, AssemblyID, InstructionID)

            Case 392
                DisplayThisOne = CSAssemblyInstructionFiltering_Case392(SourceWindow, AssemblyID, InstructionID)

            Case 393
                DisplayThisOne = CSAssemblyInstructionFiltering_Case393(SourceWindow, AssemblyID, InstructionID)

            Case 394
                DisplayThisOne = CSAssemblyInstructionFiltering_Case394(SourceWindow, AssemblyID, InstructionID)

            Case 395
                DisplayThisOne = CSAssemblyInstructionFiltering_Case395(SourceWindow, AssemblyID, InstructionID)

            Case 396
                DisplayThisOne = CSAssemblyInstructionFiltering_Case396(SourceWindow, AssemblyID, InstructionID)

            Case 397
                DisplayThisOne = CSAssemblyInstructionFiltering_Case397(SourceWindow, AssemblyID, InstructionID)

            ' The same holds for 399 listed ahead of 398: each value reaches its own routine
            ' regardless of the order of these two branches.
            Case 399
                DisplayThisOne = CSAssemblyInstructionFiltering_Case399(SourceWindow, AssemblyID, InstructionID)

            Case 398
                DisplayThisOne = CSAssemblyInstructionFiltering_Case398(SourceWindow, AssemblyID, InstructionID)

            Case 400
                DisplayThisOne = CSAssemblyInstructionFiltering_Case400(SourceWindow, AssemblyID, InstructionID)

            Case 401
                DisplayThisOne = CSAssemblyInstructionFiltering_Case401(SourceWindow, AssemblyID, InstructionID)

            Case 402
                DisplayThisOne = CSAssemblyInstructionFiltering_Case402(SourceWindow, AssemblyID, InstructionID)

            Case 403
                DisplayThisOne = CSAssemblyInstructionFiltering_Case403(SourceWindow, AssemblyID, InstructionID)

            Case 404
                DisplayThisOne = CSAssemblyInstructionFiltering_Case404(SourceWindow, AssemblyID, InstructionID)

            Case 405
                DisplayThisOne = CSAssemblyInstructionFiltering_Case405(SourceWindow, AssemblyID, InstructionID)

            Case 406
                DisplayThisOne = CSAssemblyInstructionFiltering_Case406(SourceWindow, AssemblyID, InstructionID)

            Case 407
                DisplayThisOne = CSAssemblyInstructionFiltering_Case407(SourceWindow, AssemblyID, InstructionID)

            Case 384
                DisplayThisOne = CSAssemblyInstructionFiltering_Case384(SourceWindow, AssemblyID, InstructionID)

            Case 385
                DisplayThisOne = CSAssemblyInstructionFiltering_Case385(SourceWindow, AssemblyID, InstructionID)

            Case 386
                DisplayThisOne = CSAssemblyInstructionFiltering_Case386(SourceWindow, AssemblyID, InstructionID)

            Case 387
                DisplayThisOne = CSAssemblyInstructionFiltering_Case387(SourceWindow, AssemblyID, InstructionID)

            Case 388
                DisplayThisOne = CSAssemblyInstructionFiltering_Case388(SourceWindow, AssemblyID, InstructionID)

            Case 389
                DisplayThisOne = CSAssemblyInstructionFiltering_Case389(SourceWindow, AssemblyID, InstructionID)

            ' IDs from 62 to 84 are listed here with 76 absent, so InstructionID 76 falls through
            ' and keeps the True default while 75 and 77 are each sent to their own routine.
            Case 62
                DisplayThisOne = CSAssemblyInstructionFiltering_Case62(SourceWindow, AssemblyID, InstructionID)

            Case 69
                DisplayThisOne = CSAssemblyInstructionFiltering_Case69(SourceWindow, AssemblyID, InstructionID)

            Case 70
                DisplayThisOne = CSAssemblyInstructionFiltering_Case70(SourceWindow, AssemblyID, InstructionID)

            Case 71
                DisplayThisOne = CSAssemblyInstructionFiltering_Case71(SourceWindow, AssemblyID, InstructionID)

            Case 72
                DisplayThisOne = CSAssemblyInstructionFiltering_Case72(SourceWindow, AssemblyID, InstructionID)

            Case 73
                DisplayThisOne = CSAssemblyInstructionFiltering_Case73(SourceWindow, AssemblyID, InstructionID)

            Case 74
                DisplayThisOne = CSAssemblyInstructionFiltering_Case74(SourceWindow, AssemblyID, InstructionID)

            Case 75
                DisplayThisOne = CSAssemblyInstructionFiltering_Case75(SourceWindow, AssemblyID, InstructionID)

            Case 77
                DisplayThisOne = CSAssemblyInstructionFiltering_Case77(SourceWindow, AssemblyID, InstructionID)

            Case 78
                DisplayThisOne = CSAssemblyInstructionFiltering_Case78(SourceWindow, AssemblyID, InstructionID)

            Case 79
                DisplayThisOne = CSAssemblyInstructionFiltering_Case79(SourceWindow, AssemblyID, InstructionID)

            Case 80
                DisplayThisOne = CSAssemblyInstructionFiltering_Case80(SourceWindow, AssemblyID, InstructionID)

            Case 81
                DisplayThisOne = CSAssemblyInstructionFiltering_Case81(SourceWindow, AssemblyID, InstructionID)

            Case 82
                DisplayThisOne = CSAssemblyInstructionFiltering_Case82(SourceWindow, AssemblyID, InstructionID)

            Case 83
                DisplayThisOne = CSAssemblyInstructionFiltering_Case83(SourceWindow, AssemblyID, InstructionID)

            Case 84
                DisplayThisOne = CSAssemblyInstructionFiltering_Case84(SourceWindow, AssemblyID, InstructionID)

            Case 63
                DisplayThisOne = CSAssemblyInstructionFiltering_Case63(SourceWindow, AssemblyID, InstructionID)

            Case 64
                DisplayThisOne = CSAssemblyInstructionFiltering_Case64(SourceWindow, AssemblyID, InstructionID)

            Case 65
                DisplayThisOne = CSAssemblyInstructionFiltering_Case65(SourceWindow, AssemblyID, InstructionID)

            Case 66
                DisplayThisOne = CSAssemblyInstructionFiltering_Case66(SourceWindow, AssemblyID, InstructionID)

            Case 67
                DisplayThisOne = CSAssemblyInstructionFiltering_Case67(SourceWindow, AssemblyID, InstructionID)

            Case 68
                DisplayThisOne = CSAssemblyInstructionFiltering_Case68(SourceWindow, AssemblyID, InstructionID)

            ' IDs 91 to 112 are spread over two groups in this area; 91, 98 to 112 and then 92 to
            ' 97 come in that order, and 113 only appears much further down, near the end of the
            ' Select.
            Case 91
                DisplayThisOne = CSAssemblyInstructionFiltering_Case91(SourceWindow, AssemblyID, InstructionID)

            Case 98
                DisplayThisOne = CSAssemblyInstructionFiltering_Case98(SourceWindow, AssemblyID, InstructionID)

            Case 99
                DisplayThisOne = CSAssemblyInstructionFiltering_Case99(SourceWindow, AssemblyID, InstructionID)

            Case 100
                DisplayThisOne = CSAssemblyInstructionFiltering_Case100(SourceWindow, AssemblyID, InstructionID)

            Case 101
                DisplayThisOne = CSAssemblyInstructionFiltering_Case101(SourceWindow, AssemblyID, InstructionID)

            Case 102
                DisplayThisOne = CSAssemblyInstructionFiltering_Case102(SourceWindow, AssemblyID, InstructionID)

            Case 103
                DisplayThisOne = CSAssemblyInstructionFiltering_Case103(SourceWindow, AssemblyID, InstructionID)

            Case 104
                DisplayThisOne = CSAssemblyInstructionFiltering_Case104(SourceWindow, AssemblyID, InstructionID)

            Case 105
                DisplayThisOne = CSAssemblyInstructionFiltering_Case105(SourceWindow, AssemblyID, InstructionID)

            Case 106
                DisplayThisOne = CSAssemblyInstructionFiltering_Case106(SourceWindow, AssemblyID, InstructionID)

            Case 107
                DisplayThisOne = CSAssemblyInstructionFiltering_Case107(SourceWindow, AssemblyID, InstructionID)

            Case 108
                DisplayThisOne = CSAssemblyInstructionFiltering_Case108(SourceWindow, AssemblyID, InstructionID)

            Case 109
                DisplayThisOne = CSAssemblyInstructionFiltering_Case109(SourceWindow, AssemblyID, InstructionID)

            Case 110
                DisplayThisOne = CSAssemblyInstructionFiltering_Case110(SourceWindow, AssemblyID, InstructionID)

            Case 111
                DisplayThisOne = CSAssemblyInstructionFiltering_Case111(SourceWindow, AssemblyID, InstructionID)

            Case 112
                DisplayThisOne = CSAssemblyInstructionFiltering_Case112(SourceWindow, AssemblyID, InstructionID)

            Case 92
                DisplayThisOne = CSAssemblyInstructionFiltering_Case92(SourceWindow, AssemblyID, InstructionID)

            Case 93
                DisplayThisOne = CSAssemblyInstructionFiltering_Case93(SourceWindow, AssemblyID, InstructionID)

            Case 94
                DisplayThisOne = CSAssemblyInstructionFiltering_Case94(SourceWindow, AssemblyID, InstructionID)

            Case 95
                DisplayThisOne = CSAssemblyInstructionFiltering_Case95(SourceWindow, AssemblyID, InstructionID)

            Case 96
                DisplayThisOne = CSAssemblyInstructionFiltering_Case96(SourceWindow, AssemblyID, InstructionID)

            Case 97
                DisplayThisOne = CSAssemblyInstructionFiltering_Case97(SourceWindow, AssemblyID, InstructionID)

            ' Example trace: InstructionID 114 with a valid window calls
            ' CSAssemblyInstructionFiltering_Case114; if that routine returns False the method
            ' returns False, and if it returns True the method returns True, since nothing after
            ' the Select changes the value.
            Case 114
                DisplayThisOne = CSAssemblyInstructionFiltering_Case114(SourceWindow, AssemblyID, InstructionID)

            Case 121
                DisplayThisOne = CSAssemblyInstructionFiltering_Case121(SourceWindow, AssemblyID, InstructionID)

            Case 122
                DisplayThisOne = CSAssemblyInstructionFiltering_Case122(SourceWindow, AssemblyID, InstructionID)

            Case 123
                DisplayThisOne = CSAssemblyInstructionFiltering_Case123(SourceWindow, AssemblyID, InstructionID)

            Case 124
                DisplayThisOne = CSAssemblyInstructionFiltering_Case124(SourceWindow, AssemblyID, InstructionID)

            Case 125
                DisplayThisOne = CSAssemblyInstructionFiltering_Case125(SourceWindow, AssemblyID, InstructionID)

            Case 126
                DisplayThisOne = CSAssemblyInstructionFiltering_Case126(SourceWindow, AssemblyID, InstructionID)

            Case 127
                DisplayThisOne = CSAssemblyInstructionFiltering_Case127(SourceWindow, AssemblyID, InstructionID)

            Case 128
                DisplayThisOne = CSAssemblyInstructionFiltering_Case128(SourceWindow, AssemblyID, InstructionID)

            Case 129
                DisplayThisOne = CSAssemblyInstructionFiltering_Case129(SourceWindow, AssemblyID, InstructionID)

            Case 130
                DisplayThisOne = CSAssemblyInstructionFiltering_Case130(SourceWindow, AssemblyID, InstructionID)

            Case 131
                DisplayThisOne = CSAssemblyInstructionFiltering_Case131(SourceWindow, AssemblyID, InstructionID)

            Case 132
                DisplayThisOne = CSAssemblyInstructionFiltering_Case132(SourceWindow, AssemblyID, InstructionID)

            Case 133
                DisplayThisOne = CSAssemblyInstructionFiltering_Case133(SourceWindow, AssemblyID, InstructionID)

            Case 134
                DisplayThisOne = CSAssemblyInstructionFiltering_Case134(SourceWindow, AssemblyID, InstructionID)

            Case 135
                DisplayThisOne = CSAssemblyInstructionFiltering_Case135(SourceWindow, AssemblyID, InstructionID)

            Case 682
                DisplayThisOne = CSAssemblyInstructionFiltering_Case682(SourceWindow, AssemblyID, InstructionID)

            Case 683
                DisplayThisOne = CSAssemblyInstructionFiltering_Case683(SourceWindow, AssemblyID, InstructionID)

            Case 684
                DisplayThisOne = CSAssemblyInstructionFiltering_Case684(SourceWindow, AssemblyID, InstructionID)

            Case 685
                DisplayThisOne = CSAssemblyInstructionFiltering_Case685(SourceWindow, AssemblyID, InstructionID)

            Case 115
                DisplayThisOne = CSAssemblyInstructionFiltering_Case115(SourceWindow, AssemblyID, InstructionID)

            Case 116
                DisplayThisOne = CSAssemblyInstructionFiltering_Case116(SourceWindow, AssemblyID, InstructionID)

            Case 117
                DisplayThisOne = CSAssemblyInstructionFiltering_Case117(SourceWindow, AssemblyID, InstructionID)

            Case 118
                DisplayThisOne = CSAssemblyInstructionFiltering_Case118(SourceWindow, AssemblyID, InstructionID)

            Case 119
                DisplayThisOne = CSAssemblyInstructionFiltering_Case119(SourceWindow, AssemblyID, InstructionID)

            Case 120
                DisplayThisOne = CSAssemblyInstructionFiltering_Case120(SourceWindow, AssemblyID, InstructionID)

            ' Because only one branch runs, a routine reached for ID 136 cannot also trigger the
            ' routine for 137 or any other ID within the same call; each call yields exactly one
            ' routine result or the default.
            Case 136
                DisplayThisOne = CSAssemblyInstructionFiltering_Case136(SourceWindow, AssemblyID, InstructionID)

            Case 143
                DisplayThisOne = CSAssemblyInstructionFiltering_Case143(SourceWindow, AssemblyID, InstructionID)

            Case 145
                DisplayThisOne = CSAssemblyInstructionFiltering_Case145(SourceWindow, AssemblyID, InstructionID)

            Case 144
                DisplayThisOne = CSAssemblyInstructionFiltering_Case144(SourceWindow, AssemblyID, InstructionID)

            Case 146
                DisplayThisOne = CSAssemblyInstructionFiltering_Case146(SourceWindow, AssemblyID, InstructionID)

            Case 147
                DisplayThisOne = CSAssemblyInstructionFiltering_Case147(SourceWindow, AssemblyID, InstructionID)

            Case 148
                DisplayThisOne = CSAssemblyInstructionFiltering_Case148(SourceWindow, AssemblyID, InstructionID)

            Case 149
                DisplayThisOne = CSAssemblyInstructionFiltering_Case149(SourceWindow, AssemblyID, InstructionID)

            Case 150
                DisplayThisOne = CSAssemblyInstructionFiltering_Case150(SourceWindow, AssemblyID, InstructionID)

            Case 151
                DisplayThisOne = CSAssemblyInstructionFiltering_Case151(SourceWindow, AssemblyID, InstructionID)

            Case 152
                DisplayThisOne = CSAssemblyInstructionFiltering_Case152(SourceWindow, AssemblyID, InstructionID)

            Case 153
                DisplayThisOne = CSAssemblyInstructionFiltering_Case153(SourceWindow, AssemblyID, InstructionID)

            Case 154
                DisplayThisOne = CSAssemblyInstructionFiltering_Case154(SourceWindow, AssemblyID, InstructionID)

            Case 155
                DisplayThisOne = CSAssemblyInstructionFiltering_Case155(SourceWindow, AssemblyID, InstructionID)

            Case 156
                DisplayThisOne = CSAssemblyInstructionFiltering_Case156(SourceWindow, AssemblyID, InstructionID)

            Case 157
                DisplayThisOne = CSAssemblyInstructionFiltering_Case157(SourceWindow, AssemblyID, InstructionID)

            Case 159
                DisplayThisOne = CSAssemblyInstructionFiltering_Case159(SourceWindow, AssemblyID, InstructionID)

            Case 160
                DisplayThisOne = CSAssemblyInstructionFiltering_Case160(SourceWindow, AssemblyID, InstructionID)

            Case 158
                DisplayThisOne = CSAssemblyInstructionFiltering_Case158(SourceWindow, AssemblyID, InstructionID)

            Case 161
                DisplayThisOne = CSAssemblyInstructionFiltering_Case161(SourceWindow, AssemblyID, InstructionID)

            Case 137
                DisplayThisOne = CSAssemblyInstructionFiltering_Case137(SourceWindow, AssemblyID, InstructionID)

            Case 138
                DisplayThisOne = CSAssemblyInstructionFiltering_Case138(SourceWindow, AssemblyID, InstructionID)

            Case 139
                DisplayThisOne = CSAssemblyInstructionFiltering_Case139(SourceWindow, AssemblyID, InstructionID)

            Case 140
                DisplayThisOne = CSAssemblyInstructionFiltering_Case140(SourceWindow, AssemblyID, InstructionID)

            Case 141
                DisplayThisOne = CSAssemblyInstructionFiltering_Case141(SourceWindow, AssemblyID, InstructionID)

            Case 142
                DisplayThisOne = CSAssemblyInstructionFiltering_Case142(SourceWindow, AssemblyID, InstructionID)

            ' IDs 162 to 185 are interleaved with 269 to 271; a call with 270 reaches
            ' CSAssemblyInstructionFiltering_Case270 from this region even though its neighbours
            ' in value, 269 and 271, are separated by the 182 and 183 branches.
            Case 162
                DisplayThisOne = CSAssemblyInstructionFiltering_Case162(SourceWindow, AssemblyID, InstructionID)

            Case 169
                DisplayThisOne = CSAssemblyInstructionFiltering_Case169(SourceWindow, AssemblyID, InstructionID)

            Case 171
                DisplayThisOne = CSAssemblyInstructionFiltering_Case171(SourceWindow, AssemblyID, InstructionID)

            Case 170
                DisplayThisOne = CSAssemblyInstructionFiltering_Case170(SourceWindow, AssemblyID, InstructionID)

            Case 172
                DisplayThisOne = CSAssemblyInstructionFiltering_Case172(SourceWindow, AssemblyID, InstructionID)

            Case 173
                DisplayThisOne = CSAssemblyInstructionFiltering_Case173(SourceWindow, AssemblyID, InstructionID)

            Case 174
                DisplayThisOne = CSAssemblyInstructionFiltering_Case174(SourceWindow, AssemblyID, InstructionID)

            Case 175
                DisplayThisOne = CSAssemblyInstructionFiltering_Case175(SourceWindow, AssemblyID, InstructionID)

            Case 176
                DisplayThisOne = CSAssemblyInstructionFiltering_Case176(SourceWindow, AssemblyID, InstructionID)

            Case 177
                DisplayThisOne = CSAssemblyInstructionFiltering_Case177(SourceWindow, AssemblyID, InstructionID)

            Case 178
                DisplayThisOne = CSAssemblyInstructionFiltering_Case178(SourceWindow, AssemblyID, InstructionID)

            Case 179
                DisplayThisOne = CSAssemblyInstructionFiltering_Case179(SourceWindow, AssemblyID, InstructionID)

            Case 180
                DisplayThisOne = CSAssemblyInstructionFiltering_Case180(SourceWindow, AssemblyID, InstructionID)

            Case 181
                DisplayThisOne = CSAssemblyInstructionFiltering_Case181(SourceWindow, AssemblyID, InstructionID)

            Case 269
                DisplayThisOne = CSAssemblyInstructionFiltering_Case269(SourceWindow, AssemblyID, InstructionID)

            Case 270
                DisplayThisOne = CSAssemblyInstructionFiltering_Case270(SourceWindow, AssemblyID, InstructionID)

            Case 182
                DisplayThisOne = CSAssemblyInstructionFiltering_Case182(SourceWindow, AssemblyID, InstructionID)

            Case 183
                DisplayThisOne = CSAssemblyInstructionFiltering_Case183(SourceWindow, AssemblyID, InstructionID)

            Case 271
                DisplayThisOne = CSAssemblyInstructionFiltering_Case271(SourceWindow, AssemblyID, InstructionID)

            Case 184
                DisplayThisOne = CSAssemblyInstructionFiltering_Case184(SourceWindow, AssemblyID, InstructionID)

            Case 163
                DisplayThisOne = CSAssemblyInstructionFiltering_Case163(SourceWindow, AssemblyID, InstructionID)

            Case 164
                DisplayThisOne = CSAssemblyInstructionFiltering_Case164(SourceWindow, AssemblyID, InstructionID)

            Case 165
                DisplayThisOne = CSAssemblyInstructionFiltering_Case165(SourceWindow, AssemblyID, InstructionID)

            Case 166
                DisplayThisOne = CSAssemblyInstructionFiltering_Case166(SourceWindow, AssemblyID, InstructionID)

            Case 167
                DisplayThisOne = CSAssemblyInstructionFiltering_Case167(SourceWindow, AssemblyID, InstructionID)

            Case 168
                DisplayThisOne = CSAssemblyInstructionFiltering_Case168(SourceWindow, AssemblyID, InstructionID)

            Case 185
                DisplayThisOne = CSAssemblyInstructionFiltering_Case185(SourceWindow, AssemblyID, InstructionID)

            ' Within 278 to 301 the label 286 never appears, so InstructionID 286 keeps True while
            ' 285 and 287 are each dispatched.
            Case 278
                DisplayThisOne = CSAssemblyInstructionFiltering_Case278(SourceWindow, AssemblyID, InstructionID)

            Case 279
                DisplayThisOne = CSAssemblyInstructionFiltering_Case279(SourceWindow, AssemblyID, InstructionID)

            Case 280
                DisplayThisOne = CSAssemblyInstructionFiltering_Case280(SourceWindow, AssemblyID, InstructionID)

            Case 281
                DisplayThisOne = CSAssemblyInstructionFiltering_Case281(SourceWindow, AssemblyID, InstructionID)

            Case 282
                DisplayThisOne = CSAssemblyInstructionFiltering_Case282(SourceWindow, AssemblyID, InstructionID)

            Case 283
                DisplayThisOne = CSAssemblyInstructionFiltering_Case283(SourceWindow, AssemblyID, InstructionID)

            Case 284
                DisplayThisOne = CSAssemblyInstructionFiltering_Case284(SourceWindow, AssemblyID, InstructionID)

            Case 285
                DisplayThisOne = CSAssemblyInstructionFiltering_Case285(SourceWindow, AssemblyID, InstructionID)

            Case 301
                DisplayThisOne = CSAssemblyInstructionFiltering_Case301(SourceWindow, AssemblyID, InstructionID)

            Case 287
                DisplayThisOne = CSAssemblyInstructionFiltering_Case287(SourceWindow, AssemblyID, InstructionID)

            Case 288
                DisplayThisOne = CSAssemblyInstructionFiltering_Case288(SourceWindow, AssemblyID, InstructionID)

            Case 289
                DisplayThisOne = CSAssemblyInstructionFiltering_Case289(SourceWindow, AssemblyID, InstructionID)

            Case 290
                DisplayThisOne = CSAssemblyInstructionFiltering_Case290(SourceWindow, AssemblyID, InstructionID)

            Case 291
                DisplayThisOne = CSAssemblyInstructionFiltering_Case291(SourceWindow, AssemblyID, InstructionID)

            Case 292
                DisplayThisOne = CSAssemblyInstructionFiltering_Case292(SourceWindow, AssemblyID, InstructionID)

            Case 293
                DisplayThisOne = CSAssemblyInstructionFiltering_Case293(SourceWindow, AssemblyID, InstructionID)

            Case 294
                DisplayThisOne = CSAssemblyInstructionFiltering_Case294(SourceWindow, AssemblyID, InstructionID)

            Case 295
                DisplayThisOne = CSAssemblyInstructionFiltering_Case295(SourceWindow, AssemblyID, InstructionID)

            Case 296
                DisplayThisOne = CSAssemblyInstructionFiltering_Case296(SourceWindow, AssemblyID, InstructionID)

            Case 272
                DisplayThisOne = CSAssemblyInstructionFiltering_Case272(SourceWindow, AssemblyID, InstructionID)

            Case 273
                DisplayThisOne = CSAssemblyInstructionFiltering_Case273(SourceWindow, AssemblyID, InstructionID)

            Case 274
                DisplayThisOne = CSAssemblyInstructionFiltering_Case274(SourceWindow, AssemblyID, InstructionID)

            Case 275
                DisplayThisOne = CSAssemblyInstructionFiltering_Case275(SourceWindow, AssemblyID, InstructionID)

            Case 276
                DisplayThisOne = CSAssemblyInstructionFiltering_Case276(SourceWindow, AssemblyID, InstructionID)

            Case 303
                DisplayThisOne = CSAssemblyInstructionFiltering_Case303(SourceWindow, AssemblyID, InstructionID)

            Case 299
                DisplayThisOne = CSAssemblyInstructionFiltering_Case299(SourceWindow, AssemblyID, InstructionID)

            ' IDs 309 to 327 form an unbroken run here, each mapped to the routine of the same
            ' number, so a new ID inside this range needs its own branch; nothing here covers a
            ' range.
            Case 309
                DisplayThisOne = CSAssemblyInstructionFiltering_Case309(SourceWindow, AssemblyID, InstructionID)

            Case 310
                DisplayThisOne = CSAssemblyInstructionFiltering_Case310(SourceWindow, AssemblyID, InstructionID)

            Case 311
                DisplayThisOne = CSAssemblyInstructionFiltering_Case311(SourceWindow, AssemblyID, InstructionID)

            Case 312
                DisplayThisOne = CSAssemblyInstructionFiltering_Case312(SourceWindow, AssemblyID, InstructionID)

            Case 313
                DisplayThisOne = CSAssemblyInstructionFiltering_Case313(SourceWindow, AssemblyID, InstructionID)

            Case 314
                DisplayThisOne = CSAssemblyInstructionFiltering_Case314(SourceWindow, AssemblyID, InstructionID)

            Case 315
                DisplayThisOne = CSAssemblyInstructionFiltering_Case315(SourceWindow, AssemblyID, InstructionID)

            Case 316
                DisplayThisOne = CSAssemblyInstructionFiltering_Case316(SourceWindow, AssemblyID, InstructionID)

            Case 317
                DisplayThisOne = CSAssemblyInstructionFiltering_Case317(SourceWindow, AssemblyID, InstructionID)

            Case 318
                DisplayThisOne = CSAssemblyInstructionFiltering_Case318(SourceWindow, AssemblyID, InstructionID)

            Case 319
                DisplayThisOne = CSAssemblyInstructionFiltering_Case319(SourceWindow, AssemblyID, InstructionID)

            Case 320
                DisplayThisOne = CSAssemblyInstructionFiltering_Case320(SourceWindow, AssemblyID, InstructionID)

            Case 321
                DisplayThisOne = CSAssemblyInstructionFiltering_Case321(SourceWindow, AssemblyID, InstructionID)

            Case 322
                DisplayThisOne = CSAssemblyInstructionFiltering_Case322(SourceWindow, AssemblyID, InstructionID)

            Case 323
                DisplayThisOne = CSAssemblyInstructionFiltering_Case323(SourceWindow, AssemblyID, InstructionID)

            Case 324
                DisplayThisOne = CSAssemblyInstructionFiltering_Case324(SourceWindow, AssemblyID, InstructionID)

            Case 325
                DisplayThisOne = CSAssemblyInstructionFiltering_Case325(SourceWindow, AssemblyID, InstructionID)

            Case 326
                DisplayThisOne = CSAssemblyInstructionFiltering_Case326(SourceWindow, AssemblyID, InstructionID)

            Case 327
                DisplayThisOne = CSAssemblyInstructionFiltering_Case327(SourceWindow, AssemblyID, InstructionID)

            Case 300
                DisplayThisOne = CSAssemblyInstructionFiltering_Case300(SourceWindow, AssemblyID, InstructionID)

            Case 304
                DisplayThisOne = CSAssemblyInstructionFiltering_Case304(SourceWindow, AssemblyID, InstructionID)

            Case 305
                DisplayThisOne = CSAssemblyInstructionFiltering_Case305(SourceWindow, AssemblyID, InstructionID)

            Case 306
                DisplayThisOne = CSAssemblyInstructionFiltering_Case306(SourceWindow, AssemblyID, InstructionID)

            Case 307
                DisplayThisOne = CSAssemblyInstructionFiltering_Case307(SourceWindow, AssemblyID, InstructionID)

            Case 308
                DisplayThisOne = CSAssemblyInstructionFiltering_Case308(SourceWindow, AssemblyID, InstructionID)

            ' Gaps matter: 344 is skipped between 343 and 345, so InstructionID 344 returns True
            ' without calling anything, while every neighbour goes to its routine.
            Case 328
                DisplayThisOne = CSAssemblyInstructionFiltering_Case328(SourceWindow, AssemblyID, InstructionID)

            Case 335
                DisplayThisOne = CSAssemblyInstructionFiltering_Case335(SourceWindow, AssemblyID, InstructionID)

            Case 336
                DisplayThisOne = CSAssemblyInstructionFiltering_Case336(SourceWindow, AssemblyID, InstructionID)

            Case 337
                DisplayThisOne = CSAssemblyInstructionFiltering_Case337(SourceWindow, AssemblyID, InstructionID)

            Case 338
                DisplayThisOne = CSAssemblyInstructionFiltering_Case338(SourceWindow, AssemblyID, InstructionID)

            Case 339
                DisplayThisOne = CSAssemblyInstructionFiltering_Case339(SourceWindow, AssemblyID, InstructionID)

            Case 340
                DisplayThisOne = CSAssemblyInstructionFiltering_Case340(SourceWindow, AssemblyID, InstructionID)

            Case 341
                DisplayThisOne = CSAssemblyInstructionFiltering_Case341(SourceWindow, AssemblyID, InstructionID)

            Case 342
                DisplayThisOne = CSAssemblyInstructionFiltering_Case342(SourceWindow, AssemblyID, InstructionID)

            Case 343
                DisplayThisOne = CSAssemblyInstructionFiltering_Case343(SourceWindow, AssemblyID, InstructionID)

            Case 345
                DisplayThisOne = CSAssemblyInstructionFiltering_Case345(SourceWindow, AssemblyID, InstructionID)

            Case 346
                DisplayThisOne = CSAssemblyInstructionFiltering_Case346(SourceWindow, AssemblyID, InstructionID)

            Case 347
                DisplayThisOne = CSAssemblyInstructionFiltering_Case347(SourceWindow, AssemblyID, InstructionID)

            Case 348
                DisplayThisOne = CSAssemblyInstructionFiltering_Case348(SourceWindow, AssemblyID, InstructionID)

            Case 349
                DisplayThisOne = CSAssemblyInstructionFiltering_Case349(SourceWindow, AssemblyID, InstructionID)

            Case 350
                DisplayThisOne = CSAssemblyInstructionFiltering_Case350(SourceWindow, AssemblyID, InstructionID)

            Case 351
                DisplayThisOne = CSAssemblyInstructionFiltering_Case351(SourceWindow, AssemblyID, InstructionID)

            Case 352
                DisplayThisOne = CSAssemblyInstructionFiltering_Case352(SourceWindow, AssemblyID, InstructionID)

            Case 353
                DisplayThisOne = CSAssemblyInstructionFiltering_Case353(SourceWindow, AssemblyID, InstructionID)

            Case 354
                DisplayThisOne = CSAssemblyInstructionFiltering_Case354(SourceWindow, AssemblyID, InstructionID)

            Case 329
                DisplayThisOne = CSAssemblyInstructionFiltering_Case329(SourceWindow, AssemblyID, InstructionID)

            Case 330
                DisplayThisOne = CSAssemblyInstructionFiltering_Case330(SourceWindow, AssemblyID, InstructionID)

            Case 331
                DisplayThisOne = CSAssemblyInstructionFiltering_Case331(SourceWindow, AssemblyID, InstructionID)

            Case 332
                DisplayThisOne = CSAssemblyInstructionFiltering_Case332(SourceWindow, AssemblyID, InstructionID)

            Case 333
                DisplayThisOne = CSAssemblyInstructionFiltering_Case333(SourceWindow, AssemblyID, InstructionID)

            Case 334
                DisplayThisOne = CSAssemblyInstructionFiltering_Case334(SourceWindow, AssemblyID, InstructionID)

            Case 552
                DisplayThisOne = CSAssemblyInstructionFiltering_Case552(SourceWindow, AssemblyID, InstructionID)

            ' The 1004 to 1034 IDs appear in no numeric order; a caller passing 1021 still reaches
            ' CSAssemblyInstructionFiltering_Case1021 only after the earlier labels fail to match,
            ' which changes timing only, never the result.
            Case 1013
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1013(SourceWindow, AssemblyID, InstructionID)

            Case 1027
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1027(SourceWindow, AssemblyID, InstructionID)

            Case 1034
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1034(SourceWindow, AssemblyID, InstructionID)

            Case 1006
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1006(SourceWindow, AssemblyID, InstructionID)

            Case 1009
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1009(SourceWindow, AssemblyID, InstructionID)

            Case 1012
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1012(SourceWindow, AssemblyID, InstructionID)

            Case 1033
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1033(SourceWindow, AssemblyID, InstructionID)

            Case 1016
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1016(SourceWindow, AssemblyID, InstructionID)

            Case 1020
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1020(SourceWindow, AssemblyID, InstructionID)

            Case 1023
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1023(SourceWindow, AssemblyID, InstructionID)

            Case 1004
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1004(SourceWindow, AssemblyID, InstructionID)

            Case 1011
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1011(SourceWindow, AssemblyID, InstructionID)

            Case 1010
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1010(SourceWindow, AssemblyID, InstructionID)

            Case 1030
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1030(SourceWindow, AssemblyID, InstructionID)

            Case 1014
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1014(SourceWindow, AssemblyID, InstructionID)

            Case 1025
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1025(SourceWindow, AssemblyID, InstructionID)

            Case 1007
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1007(SourceWindow, AssemblyID, InstructionID)

            Case 1032
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1032(SourceWindow, AssemblyID, InstructionID)

            Case 1019
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1019(SourceWindow, AssemblyID, InstructionID)

            Case 1017
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1017(SourceWindow, AssemblyID, InstructionID)

            Case 1018
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1018(SourceWindow, AssemblyID, InstructionID)

            Case 1015
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1015(SourceWindow, AssemblyID, InstructionID)

            Case 1026
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1026(SourceWindow, AssemblyID, InstructionID)

            Case 1008
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1008(SourceWindow, AssemblyID, InstructionID)

            Case 1022
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1022(SourceWindow, AssemblyID, InstructionID)

            Case 1031
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1031(SourceWindow, AssemblyID, InstructionID)

            Case 1029
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1029(SourceWindow, AssemblyID, InstructionID)

            Case 1028
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1028(SourceWindow, AssemblyID, InstructionID)

            Case 1024
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1024(SourceWindow, AssemblyID, InstructionID)

            Case 1005
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1005(SourceWindow, AssemblyID, InstructionID)

            Case 1021
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1021(SourceWindow, AssemblyID, InstructionID)

            Case 215
                DisplayThisOne = CSAssemblyInstructionFiltering_Case215(SourceWindow, AssemblyID, InstructionID)

            Case 1085
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1085(SourceWindow, AssemblyID, InstructionID)

            Case 246
                DisplayThisOne = CSAssemblyInstructionFiltering_Case246(SourceWindow, AssemblyID, InstructionID)

            Case 247
                DisplayThisOne = CSAssemblyInstructionFiltering_Case247(SourceWindow, AssemblyID, InstructionID)

            Case 245
                DisplayThisOne = CSAssemblyInstructionFiltering_Case245(SourceWindow, AssemblyID, InstructionID)

            Case 214
                DisplayThisOne = CSAssemblyInstructionFiltering_Case214(SourceWindow, AssemblyID, InstructionID)

            Case 579
                DisplayThisOne = CSAssemblyInstructionFiltering_Case579(SourceWindow, AssemblyID, InstructionID)

            Case 542
                DisplayThisOne = CSAssemblyInstructionFiltering_Case542(SourceWindow, AssemblyID, InstructionID)

            Case 1003
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1003(SourceWindow, AssemblyID, InstructionID)

            Case 618
                DisplayThisOne = CSAssemblyInstructionFiltering_Case618(SourceWindow, AssemblyID, InstructionID)

            Case 217
                DisplayThisOne = CSAssemblyInstructionFiltering_Case217(SourceWindow, AssemblyID, InstructionID)

            Case 218
                DisplayThisOne = CSAssemblyInstructionFiltering_Case218(SourceWindow, AssemblyID, InstructionID)

            Case 699
                DisplayThisOne = CSAssemblyInstructionFiltering_Case699(SourceWindow, AssemblyID, InstructionID)

            Case 216
                DisplayThisOne = CSAssemblyInstructionFiltering_Case216(SourceWindow, AssemblyID, InstructionID)

            ' Example: InstructionID 985 is tested against every label above, matches this group
            ' at 985, calls CSAssemblyInstructionFiltering_Case985 once, and then control jumps
            ' past End Select to the return.
            Case 988
                DisplayThisOne = CSAssemblyInstructionFiltering_Case988(SourceWindow, AssemblyID, InstructionID)

            Case 987
                DisplayThisOne = CSAssemblyInstructionFiltering_Case987(SourceWindow, AssemblyID, InstructionID)

            Case 985
                DisplayThisOne = CSAssemblyInstructionFiltering_Case985(SourceWindow, AssemblyID, InstructionID)

            Case 986
                DisplayThisOne = CSAssemblyInstructionFiltering_Case986(SourceWindow, AssemblyID, InstructionID)

            Case 611
                DisplayThisOne = CSAssemblyInstructionFiltering_Case611(SourceWindow, AssemblyID, InstructionID)

            Case 597
                DisplayThisOne = CSAssemblyInstructionFiltering_Case597(SourceWindow, AssemblyID, InstructionID)

            Case 603
                DisplayThisOne = CSAssemblyInstructionFiltering_Case603(SourceWindow, AssemblyID, InstructionID)

            Case 607
                DisplayThisOne = CSAssemblyInstructionFiltering_Case607(SourceWindow, AssemblyID, InstructionID)

            Case 228
                DisplayThisOne = CSAssemblyInstructionFiltering_Case228(SourceWindow, AssemblyID, InstructionID)

            Case 238
                DisplayThisOne = CSAssemblyInstructionFiltering_Case238(SourceWindow, AssemblyID, InstructionID)

            Case 612
                DisplayThisOne = CSAssemblyInstructionFiltering_Case612(SourceWindow, AssemblyID, InstructionID)

            Case 599
                DisplayThisOne = CSAssemblyInstructionFiltering_Case599(SourceWindow, AssemblyID, InstructionID)

            Case 604
                DisplayThisOne = CSAssemblyInstructionFiltering_Case604(SourceWindow, AssemblyID, InstructionID)

            Case 608
                DisplayThisOne = CSAssemblyInstructionFiltering_Case608(SourceWindow, AssemblyID, InstructionID)

            Case 237
                DisplayThisOne = CSAssemblyInstructionFiltering_Case237(SourceWindow, AssemblyID, InstructionID)

            Case 593
                DisplayThisOne = CSAssemblyInstructionFiltering_Case593(SourceWindow, AssemblyID, InstructionID)

            Case 613
                DisplayThisOne = CSAssemblyInstructionFiltering_Case613(SourceWindow, AssemblyID, InstructionID)

            Case 600
                DisplayThisOne = CSAssemblyInstructionFiltering_Case600(SourceWindow, AssemblyID, InstructionID)

            Case 605
                DisplayThisOne = CSAssemblyInstructionFiltering_Case605(SourceWindow, AssemblyID, InstructionID)

            Case 609
                DisplayThisOne = CSAssemblyInstructionFiltering_Case609(SourceWindow, AssemblyID, InstructionID)

            Case 591
                DisplayThisOne = CSAssemblyInstructionFiltering_Case591(SourceWindow, AssemblyID, InstructionID)

            Case 594
                DisplayThisOne = CSAssemblyInstructionFiltering_Case594(SourceWindow, AssemblyID, InstructionID)

            Case 614
                DisplayThisOne = CSAssemblyInstructionFiltering_Case614(SourceWindow, AssemblyID, InstructionID)

            Case 601
                DisplayThisOne = CSAssemblyInstructionFiltering_Case601(SourceWindow, AssemblyID, InstructionID)

            Case 606
                DisplayThisOne = CSAssemblyInstructionFiltering_Case606(SourceWindow, AssemblyID, InstructionID)

            Case 610
                DisplayThisOne = CSAssemblyInstructionFiltering_Case610(SourceWindow, AssemblyID, InstructionID)

            Case 598
                DisplayThisOne = CSAssemblyInstructionFiltering_Case598(SourceWindow, AssemblyID, InstructionID)

            Case 602
                DisplayThisOne = CSAssemblyInstructionFiltering_Case602(SourceWindow, AssemblyID, InstructionID)

            Case 236
                DisplayThisOne = CSAssemblyInstructionFiltering_Case236(SourceWindow, AssemblyID, InstructionID)

            Case 661
                DisplayThisOne = CSAssemblyInstructionFiltering_Case661(SourceWindow, AssemblyID, InstructionID)

            Case 596
                DisplayThisOne = CSAssemblyInstructionFiltering_Case596(SourceWindow, AssemblyID, InstructionID)

            Case 517
                DisplayThisOne = CSAssemblyInstructionFiltering_Case517(SourceWindow, AssemblyID, InstructionID)

            Case 665
                DisplayThisOne = CSAssemblyInstructionFiltering_Case665(SourceWindow, AssemblyID, InstructionID)

            Case 666
                DisplayThisOne = CSAssemblyInstructionFiltering_Case666(SourceWindow, AssemblyID, InstructionID)

            Case 812
                DisplayThisOne = CSAssemblyInstructionFiltering_Case812(SourceWindow, AssemblyID, InstructionID)

            Case 813
                DisplayThisOne = CSAssemblyInstructionFiltering_Case813(SourceWindow, AssemblyID, InstructionID)

            Case 811
                DisplayThisOne = CSAssemblyInstructionFiltering_Case811(SourceWindow, AssemblyID, InstructionID)

            Case 519
                DisplayThisOne = CSAssemblyInstructionFiltering_Case519(SourceWindow, AssemblyID, InstructionID)

            Case 520
                DisplayThisOne = CSAssemblyInstructionFiltering_Case520(SourceWindow, AssemblyID, InstructionID)

            Case 521
                DisplayThisOne = CSAssemblyInstructionFiltering_Case521(SourceWindow, AssemblyID, InstructionID)

            Case 522
                DisplayThisOne = CSAssemblyInstructionFiltering_Case522(SourceWindow, AssemblyID, InstructionID)

            Case 619
                DisplayThisOne = CSAssemblyInstructionFiltering_Case619(SourceWindow, AssemblyID, InstructionID)

            Case 621
                DisplayThisOne = CSAssemblyInstructionFiltering_Case621(SourceWindow, AssemblyID, InstructionID)

            ' IDs 456 to 459 here and 460 to 462 much further down are separate branches; changing
            ' how 458 is filtered touches only CSAssemblyInstructionFiltering_Case458 and this
            ' label, not its neighbours.
            Case 456
                DisplayThisOne = CSAssemblyInstructionFiltering_Case456(SourceWindow, AssemblyID, InstructionID)

            Case 457
                DisplayThisOne = CSAssemblyInstructionFiltering_Case457(SourceWindow, AssemblyID, InstructionID)

            Case 458
                DisplayThisOne = CSAssemblyInstructionFiltering_Case458(SourceWindow, AssemblyID, InstructionID)

            Case 459
                DisplayThisOne = CSAssemblyInstructionFiltering_Case459(SourceWindow, AssemblyID, InstructionID)

            Case 441
                DisplayThisOne = CSAssemblyInstructionFiltering_Case441(SourceWindow, AssemblyID, InstructionID)

            Case 440
                DisplayThisOne = CSAssemblyInstructionFiltering_Case440(SourceWindow, AssemblyID, InstructionID)

            Case 213
                DisplayThisOne = CSAssemblyInstructionFiltering_Case213(SourceWindow, AssemblyID, InstructionID)

            Case 212
                DisplayThisOne = CSAssemblyInstructionFiltering_Case212(SourceWindow, AssemblyID, InstructionID)

            Case 645
                DisplayThisOne = CSAssemblyInstructionFiltering_Case645(SourceWindow, AssemblyID, InstructionID)

            Case 696
                DisplayThisOne = CSAssemblyInstructionFiltering_Case696(SourceWindow, AssemblyID, InstructionID)

            Case 697
                DisplayThisOne = CSAssemblyInstructionFiltering_Case697(SourceWindow, AssemblyID, InstructionID)

            Case 711
                DisplayThisOne = CSAssemblyInstructionFiltering_Case711(SourceWindow, AssemblyID, InstructionID)

            Case 712
                DisplayThisOne = CSAssemblyInstructionFiltering_Case712(SourceWindow, AssemblyID, InstructionID)

            Case 481
                DisplayThisOne = CSAssemblyInstructionFiltering_Case481(SourceWindow, AssemblyID, InstructionID)

            Case 482
                DisplayThisOne = CSAssemblyInstructionFiltering_Case482(SourceWindow, AssemblyID, InstructionID)

            Case 483
                DisplayThisOne = CSAssemblyInstructionFiltering_Case483(SourceWindow, AssemblyID, InstructionID)

            Case 738
                DisplayThisOne = CSAssemblyInstructionFiltering_Case738(SourceWindow, AssemblyID, InstructionID)

            Case 735
                DisplayThisOne = CSAssemblyInstructionFiltering_Case735(SourceWindow, AssemblyID, InstructionID)

            Case 736
                DisplayThisOne = CSAssemblyInstructionFiltering_Case736(SourceWindow, AssemblyID, InstructionID)

            Case 737
                DisplayThisOne = CSAssemblyInstructionFiltering_Case737(SourceWindow, AssemblyID, InstructionID)

            Case 523
                DisplayThisOne = CSAssemblyInstructionFiltering_Case523(SourceWindow, AssemblyID, InstructionID)

            Case 998
                DisplayThisOne = CSAssemblyInstructionFiltering_Case998(SourceWindow, AssemblyID, InstructionID)

            Case 999
                DisplayThisOne = CSAssemblyInstructionFiltering_Case999(SourceWindow, AssemblyID, InstructionID)

            Case 732
                DisplayThisOne = CSAssemblyInstructionFiltering_Case732(SourceWindow, AssemblyID, InstructionID)

            Case 1125
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1125(SourceWindow, AssemblyID, InstructionID)

            Case 413
                DisplayThisOne = CSAssemblyInstructionFiltering_Case413(SourceWindow, AssemblyID, InstructionID)

            Case 492
                DisplayThisOne = CSAssemblyInstructionFiltering_Case492(SourceWindow, AssemblyID, InstructionID)

            Case 821
                DisplayThisOne = CSAssemblyInstructionFiltering_Case821(SourceWindow, AssemblyID, InstructionID)

            Case 819
                DisplayThisOne = CSAssemblyInstructionFiltering_Case819(SourceWindow, AssemblyID, InstructionID)

            Case 820
                DisplayThisOne = CSAssemblyInstructionFiltering_Case820(SourceWindow, AssemblyID, InstructionID)

            Case 822
                DisplayThisOne = CSAssemblyInstructionFiltering_Case822(SourceWindow, AssemblyID, InstructionID)

            Case 823
                DisplayThisOne = CSAssemblyInstructionFiltering_Case823(SourceWindow, AssemblyID, InstructionID)

            Case 546
                DisplayThisOne = CSAssemblyInstructionFiltering_Case546(SourceWindow, AssemblyID, InstructionID)

            Case 241
                DisplayThisOne = CSAssemblyInstructionFiltering_Case241(SourceWindow, AssemblyID, InstructionID)

            Case 478
                DisplayThisOne = CSAssemblyInstructionFiltering_Case478(SourceWindow, AssemblyID, InstructionID)

            Case 815
                DisplayThisOne = CSAssemblyInstructionFiltering_Case815(SourceWindow, AssemblyID, InstructionID)

            Case 826
                DisplayThisOne = CSAssemblyInstructionFiltering_Case826(SourceWindow, AssemblyID, InstructionID)

            Case 982
                DisplayThisOne = CSAssemblyInstructionFiltering_Case982(SourceWindow, AssemblyID, InstructionID)

            Case 242
                DisplayThisOne = CSAssemblyInstructionFiltering_Case242(SourceWindow, AssemblyID, InstructionID)

            Case 845
                DisplayThisOne = CSAssemblyInstructionFiltering_Case845(SourceWindow, AssemblyID, InstructionID)

            Case 644
                DisplayThisOne = CSAssemblyInstructionFiltering_Case644(SourceWindow, AssemblyID, InstructionID)

            Case 526
                DisplayThisOne = CSAssemblyInstructionFiltering_Case526(SourceWindow, AssemblyID, InstructionID)

            Case 670
                DisplayThisOne = CSAssemblyInstructionFiltering_Case670(SourceWindow, AssemblyID, InstructionID)

            Case 430
                DisplayThisOne = CSAssemblyInstructionFiltering_Case430(SourceWindow, AssemblyID, InstructionID)

            Case 545
                DisplayThisOne = CSAssemblyInstructionFiltering_Case545(SourceWindow, AssemblyID, InstructionID)

            Case 620
                DisplayThisOne = CSAssemblyInstructionFiltering_Case620(SourceWindow, AssemblyID, InstructionID)

            Case 660
                DisplayThisOne = CSAssemblyInstructionFiltering_Case660(SourceWindow, AssemblyID, InstructionID)

            Case 1122
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1122(SourceWindow, AssemblyID, InstructionID)

            Case 1128
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1128(SourceWindow, AssemblyID, InstructionID)

            Case 420
                DisplayThisOne = CSAssemblyInstructionFiltering_Case420(SourceWindow, AssemblyID, InstructionID)

            Case 589
                DisplayThisOne = CSAssemblyInstructionFiltering_Case589(SourceWindow, AssemblyID, InstructionID)

            Case 484
                DisplayThisOne = CSAssemblyInstructionFiltering_Case484(SourceWindow, AssemblyID, InstructionID)

            Case 530
                DisplayThisOne = CSAssemblyInstructionFiltering_Case530(SourceWindow, AssemblyID, InstructionID)

            Case 529
                DisplayThisOne = CSAssemblyInstructionFiltering_Case529(SourceWindow, AssemblyID, InstructionID)

            Case 551
                DisplayThisOne = CSAssemblyInstructionFiltering_Case551(SourceWindow, AssemblyID, InstructionID)

            Case 584
                DisplayThisOne = CSAssemblyInstructionFiltering_Case584(SourceWindow, AssemblyID, InstructionID)

            Case 195
                DisplayThisOne = CSAssemblyInstructionFiltering_Case195(SourceWindow, AssemblyID, InstructionID)

            Case 554
                DisplayThisOne = CSAssemblyInstructionFiltering_Case554(SourceWindow, AssemblyID, InstructionID)

            Case 33
                DisplayThisOne = CSAssemblyInstructionFiltering_Case33(SourceWindow, AssemblyID, InstructionID)

            Case 424
                DisplayThisOne = CSAssemblyInstructionFiltering_Case424(SourceWindow, AssemblyID, InstructionID)

            Case 800
                DisplayThisOne = CSAssemblyInstructionFiltering_Case800(SourceWindow, AssemblyID, InstructionID)

            ' With Option Strict Off, the assignment from each routine's result into the Boolean
            ' DisplayThisOne would be accepted even if a routine's return type were not Boolean,
            ' with the conversion happening implicitly when the call returns.
            Case 938
                DisplayThisOne = CSAssemblyInstructionFiltering_Case938(SourceWindow, AssemblyID, InstructionID)

            Case 939
                DisplayThisOne = CSAssemblyInstructionFiltering_Case939(SourceWindow, AssemblyID, InstructionID)

            Case 758
                DisplayThisOne = CSAssemblyInstructionFiltering_Case758(SourceWindow, AssemblyID, InstructionID)

            Case 922
                DisplayThisOne = CSAssemblyInstructionFiltering_Case922(SourceWindow, AssemblyID, InstructionID)

            Case 796
                DisplayThisOne = CSAssemblyInstructionFiltering_Case796(SourceWindow, AssemblyID, InstructionID)

            Case 793
                DisplayThisOne = CSAssemblyInstructionFiltering_Case793(SourceWindow, AssemblyID, InstructionID)

            Case 790
                DisplayThisOne = CSAssemblyInstructionFiltering_Case790(SourceWindow, AssemblyID, InstructionID)

            Case 795
                DisplayThisOne = CSAssemblyInstructionFiltering_Case795(SourceWindow, AssemblyID, InstructionID)

            Case 980
                DisplayThisOne = CSAssemblyInstructionFiltering_Case980(SourceWindow, AssemblyID, InstructionID)

            Case 923
                DisplayThisOne = CSAssemblyInstructionFiltering_Case923(SourceWindow, AssemblyID, InstructionID)

            Case 797
                DisplayThisOne = CSAssemblyInstructionFiltering_Case797(SourceWindow, AssemblyID, InstructionID)

            Case 792
                DisplayThisOne = CSAssemblyInstructionFiltering_Case792(SourceWindow, AssemblyID, InstructionID)

            Case 981
                DisplayThisOne = CSAssemblyInstructionFiltering_Case981(SourceWindow, AssemblyID, InstructionID)

            Case 794
                DisplayThisOne = CSAssemblyInstructionFiltering_Case794(SourceWindow, AssemblyID, InstructionID)

            Case 928
                DisplayThisOne = CSAssemblyInstructionFiltering_Case928(SourceWindow, AssemblyID, InstructionID)

            Case 924
                DisplayThisOne = CSAssemblyInstructionFiltering_Case924(SourceWindow, AssemblyID, InstructionID)

            Case 925
                DisplayThisOne = CSAssemblyInstructionFiltering_Case925(SourceWindow, AssemblyID, InstructionID)

            Case 966
                DisplayThisOne = CSAssemblyInstructionFiltering_Case966(SourceWindow, AssemblyID, InstructionID)

            Case 955
                DisplayThisOne = CSAssemblyInstructionFiltering_Case955(SourceWindow, AssemblyID, InstructionID)

            Case 791
                DisplayThisOne = CSAssemblyInstructionFiltering_Case791(SourceWindow, AssemblyID, InstructionID)

            Case 942
                DisplayThisOne = CSAssemblyInstructionFiltering_Case942(SourceWindow, AssemblyID, InstructionID)

            Case 967
                DisplayThisOne = CSAssemblyInstructionFiltering_Case967(SourceWindow, AssemblyID, InstructionID)

            Case 804
                DisplayThisOne = CSAssemblyInstructionFiltering_Case804(SourceWindow, AssemblyID, InstructionID)

            Case 760
                DisplayThisOne = CSAssemblyInstructionFiltering_Case760(SourceWindow, AssemblyID, InstructionID)

            Case 831
                DisplayThisOne = CSAssemblyInstructionFiltering_Case831(SourceWindow, AssemblyID, InstructionID)

            Case 830
                DisplayThisOne = CSAssemblyInstructionFiltering_Case830(SourceWindow, AssemblyID, InstructionID)

            Case 739
                DisplayThisOne = CSAssemblyInstructionFiltering_Case739(SourceWindow, AssemblyID, InstructionID)

            Case 743
                DisplayThisOne = CSAssemblyInstructionFiltering_Case743(SourceWindow, AssemblyID, InstructionID)

            Case 744
                DisplayThisOne = CSAssemblyInstructionFiltering_Case744(SourceWindow, AssemblyID, InstructionID)

            Case 740
                DisplayThisOne = CSAssemblyInstructionFiltering_Case740(SourceWindow, AssemblyID, InstructionID)

            Case 1133
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1133(SourceWindow, AssemblyID, InstructionID)

            Case 1132
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1132(SourceWindow, AssemblyID, InstructionID)

            Case 956
                DisplayThisOne = CSAssemblyInstructionFiltering_Case956(SourceWindow, AssemblyID, InstructionID)

            Case 842
                DisplayThisOne = CSAssemblyInstructionFiltering_Case842(SourceWindow, AssemblyID, InstructionID)

            Case 1064
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1064(SourceWindow, AssemblyID, InstructionID)

            Case 843
                DisplayThisOne = CSAssemblyInstructionFiltering_Case843(SourceWindow, AssemblyID, InstructionID)

            Case 844
                DisplayThisOne = CSAssemblyInstructionFiltering_Case844(SourceWindow, AssemblyID, InstructionID)

            Case 836
                DisplayThisOne = CSAssemblyInstructionFiltering_Case836(SourceWindow, AssemblyID, InstructionID)

            Case 837
                DisplayThisOne = CSAssemblyInstructionFiltering_Case837(SourceWindow, AssemblyID, InstructionID)

            Case 838
                DisplayThisOne = CSAssemblyInstructionFiltering_Case838(SourceWindow, AssemblyID, InstructionID)

            Case 839
                DisplayThisOne = CSAssemblyInstructionFiltering_Case839(SourceWindow, AssemblyID, InstructionID)

            Case 901
                DisplayThisOne = CSAssemblyInstructionFiltering_Case901(SourceWindow, AssemblyID, InstructionID)

            Case 899
                DisplayThisOne = CSAssemblyInstructionFiltering_Case899(SourceWindow, AssemblyID, InstructionID)

            Case 892
                DisplayThisOne = CSAssemblyInstructionFiltering_Case892(SourceWindow, AssemblyID, InstructionID)

            Case 893
                DisplayThisOne = CSAssemblyInstructionFiltering_Case893(SourceWindow, AssemblyID, InstructionID)

            Case 745
                DisplayThisOne = CSAssemblyInstructionFiltering_Case745(SourceWindow, AssemblyID, InstructionID)

            Case 1137
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1137(SourceWindow, AssemblyID, InstructionID)

            Case 750
                DisplayThisOne = CSAssemblyInstructionFiltering_Case750(SourceWindow, AssemblyID, InstructionID)

            Case 983
                DisplayThisOne = CSAssemblyInstructionFiltering_Case983(SourceWindow, AssemblyID, InstructionID)

            Case 777
                DisplayThisOne = CSAssemblyInstructionFiltering_Case777(SourceWindow, AssemblyID, InstructionID)

            Case 776
                DisplayThisOne = CSAssemblyInstructionFiltering_Case776(SourceWindow, AssemblyID, InstructionID)

            Case 825
                DisplayThisOne = CSAssemblyInstructionFiltering_Case825(SourceWindow, AssemblyID, InstructionID)

            Case 852
                DisplayThisOne = CSAssemblyInstructionFiltering_Case852(SourceWindow, AssemblyID, InstructionID)

            Case 912
                DisplayThisOne = CSAssemblyInstructionFiltering_Case912(SourceWindow, AssemblyID, InstructionID)

            Case 846
                DisplayThisOne = CSAssemblyInstructionFiltering_Case846(SourceWindow, AssemblyID, InstructionID)

            Case 916
                DisplayThisOne = CSAssemblyInstructionFiltering_Case916(SourceWindow, AssemblyID, InstructionID)

            Case 851
                DisplayThisOne = CSAssemblyInstructionFiltering_Case851(SourceWindow, AssemblyID, InstructionID)

            Case 902
                DisplayThisOne = CSAssemblyInstructionFiltering_Case902(SourceWindow, AssemblyID, InstructionID)

            Case 900
                DisplayThisOne = CSAssemblyInstructionFiltering_Case900(SourceWindow, AssemblyID, InstructionID)

            Case 817
                DisplayThisOne = CSAssemblyInstructionFiltering_Case817(SourceWindow, AssemblyID, InstructionID)

            Case 818
                DisplayThisOne = CSAssemblyInstructionFiltering_Case818(SourceWindow, AssemblyID, InstructionID)

            Case 906
                DisplayThisOne = CSAssemblyInstructionFiltering_Case906(SourceWindow, AssemblyID, InstructionID)

            Case 834
                DisplayThisOne = CSAssemblyInstructionFiltering_Case834(SourceWindow, AssemblyID, InstructionID)

            Case 880
                DisplayThisOne = CSAssemblyInstructionFiltering_Case880(SourceWindow, AssemblyID, InstructionID)

            ' Any exception thrown by a per-ID routine is not caught here, so it leaves this
            ' method and the caller gets no True or False for that instruction.
            Case 1038
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1038(SourceWindow, AssemblyID, InstructionID)

            Case 632
                DisplayThisOne = CSAssemblyInstructionFiltering_Case632(SourceWindow, AssemblyID, InstructionID)

            Case 789
                DisplayThisOne = CSAssemblyInstructionFiltering_Case789(SourceWindow, AssemblyID, InstructionID)

            Case 915
                DisplayThisOne = CSAssemblyInstructionFiltering_Case915(SourceWindow, AssemblyID, InstructionID)

            Case 914
                DisplayThisOne = CSAssemblyInstructionFiltering_Case914(SourceWindow, AssemblyID, InstructionID)

            Case 885
                DisplayThisOne = CSAssemblyInstructionFiltering_Case885(SourceWindow, AssemblyID, InstructionID)

            Case 883
                DisplayThisOne = CSAssemblyInstructionFiltering_Case883(SourceWindow, AssemblyID, InstructionID)

            Case 884
                DisplayThisOne = CSAssemblyInstructionFiltering_Case884(SourceWindow, AssemblyID, InstructionID)

            Case 866
                DisplayThisOne = CSAssemblyInstructionFiltering_Case866(SourceWindow, AssemblyID, InstructionID)

            Case 752
                DisplayThisOne = CSAssemblyInstructionFiltering_Case752(SourceWindow, AssemblyID, InstructionID)

            Case 832
                DisplayThisOne = CSAssemblyInstructionFiltering_Case832(SourceWindow, AssemblyID, InstructionID)

            Case 921
                DisplayThisOne = CSAssemblyInstructionFiltering_Case921(SourceWindow, AssemblyID, InstructionID)

            Case 889
                DisplayThisOne = CSAssemblyInstructionFiltering_Case889(SourceWindow, AssemblyID, InstructionID)

            Case 890
                DisplayThisOne = CSAssemblyInstructionFiltering_Case890(SourceWindow, AssemblyID, InstructionID)

            Case 888
                DisplayThisOne = CSAssemblyInstructionFiltering_Case888(SourceWindow, AssemblyID, InstructionID)

            Case 886
                DisplayThisOne = CSAssemblyInstructionFiltering_Case886(SourceWindow, AssemblyID, InstructionID)

            Case 887
                DisplayThisOne = CSAssemblyInstructionFiltering_Case887(SourceWindow, AssemblyID, InstructionID)

            Case 746
                DisplayThisOne = CSAssemblyInstructionFiltering_Case746(SourceWindow, AssemblyID, InstructionID)

            Case 749
                DisplayThisOne = CSAssemblyInstructionFiltering_Case749(SourceWindow, AssemblyID, InstructionID)

            Case 748
                DisplayThisOne = CSAssemblyInstructionFiltering_Case748(SourceWindow, AssemblyID, InstructionID)

            Case 759
                DisplayThisOne = CSAssemblyInstructionFiltering_Case759(SourceWindow, AssemblyID, InstructionID)

            Case 757
                DisplayThisOne = CSAssemblyInstructionFiltering_Case757(SourceWindow, AssemblyID, InstructionID)

            Case 806
                DisplayThisOne = CSAssemblyInstructionFiltering_Case806(SourceWindow, AssemblyID, InstructionID)

            Case 807
                DisplayThisOne = CSAssemblyInstructionFiltering_Case807(SourceWindow, AssemblyID, InstructionID)

            Case 808
                DisplayThisOne = CSAssemblyInstructionFiltering_Case808(SourceWindow, AssemblyID, InstructionID)

            Case 809
                DisplayThisOne = CSAssemblyInstructionFiltering_Case809(SourceWindow, AssemblyID, InstructionID)

            Case 810
                DisplayThisOne = CSAssemblyInstructionFiltering_Case810(SourceWindow, AssemblyID, InstructionID)

            Case 937
                DisplayThisOne = CSAssemblyInstructionFiltering_Case937(SourceWindow, AssemblyID, InstructionID)

            Case 828
                DisplayThisOne = CSAssemblyInstructionFiltering_Case828(SourceWindow, AssemblyID, InstructionID)

            Case 622
                DisplayThisOne = CSAssemblyInstructionFiltering_Case622(SourceWindow, AssemblyID, InstructionID)

            Case 694
                DisplayThisOne = CSAssemblyInstructionFiltering_Case694(SourceWindow, AssemblyID, InstructionID)

            Case 695
                DisplayThisOne = CSAssemblyInstructionFiltering_Case695(SourceWindow, AssemblyID, InstructionID)

            Case 426
                DisplayThisOne = CSAssemblyInstructionFiltering_Case426(SourceWindow, AssemblyID, InstructionID)

            Case 431
                DisplayThisOne = CSAssemblyInstructionFiltering_Case431(SourceWindow, AssemblyID, InstructionID)

            Case 408
                DisplayThisOne = CSAssemblyInstructionFiltering_Case408(SourceWindow, AssemblyID, InstructionID)

            Case 206
                DisplayThisOne = CSAssemblyInstructionFiltering_Case206(SourceWindow, AssemblyID, InstructionID)

            Case 208
                DisplayThisOne = CSAssemblyInstructionFiltering_Case208(SourceWindow, AssemblyID, InstructionID)

            Case 472
                DisplayThisOne = CSAssemblyInstructionFiltering_Case472(SourceWindow, AssemblyID, InstructionID)

            Case 582
                DisplayThisOne = CSAssemblyInstructionFiltering_Case582(SourceWindow, AssemblyID, InstructionID)

            Case 581
                DisplayThisOne = CSAssemblyInstructionFiltering_Case581(SourceWindow, AssemblyID, InstructionID)

            Case 583
                DisplayThisOne = CSAssemblyInstructionFiltering_Case583(SourceWindow, AssemblyID, InstructionID)

            Case 580
                DisplayThisOne = CSAssemblyInstructionFiltering_Case580(SourceWindow, AssemblyID, InstructionID)

            ' InstructionID 44 sits well after the other low IDs such as 13, 14, 16, 22 and 23; as
            ' with every other branch, the placement has no bearing on which routine it reaches.
            Case 44
                DisplayThisOne = CSAssemblyInstructionFiltering_Case44(SourceWindow, AssemblyID, InstructionID)

            Case 489
                DisplayThisOne = CSAssemblyInstructionFiltering_Case489(SourceWindow, AssemblyID, InstructionID)

            Case 960
                DisplayThisOne = CSAssemblyInstructionFiltering_Case960(SourceWindow, AssemblyID, InstructionID)

            Case 692
                DisplayThisOne = CSAssemblyInstructionFiltering_Case692(SourceWindow, AssemblyID, InstructionID)

            Case 693
                DisplayThisOne = CSAssemblyInstructionFiltering_Case693(SourceWindow, AssemblyID, InstructionID)

            Case 587
                DisplayThisOne = CSAssemblyInstructionFiltering_Case587(SourceWindow, AssemblyID, InstructionID)

            Case 995
                DisplayThisOne = CSAssemblyInstructionFiltering_Case995(SourceWindow, AssemblyID, InstructionID)

            Case 996
                DisplayThisOne = CSAssemblyInstructionFiltering_Case996(SourceWindow, AssemblyID, InstructionID)

            Case 861
                DisplayThisOne = CSAssemblyInstructionFiltering_Case861(SourceWindow, AssemblyID, InstructionID)

            Case 862
                DisplayThisOne = CSAssemblyInstructionFiltering_Case862(SourceWindow, AssemblyID, InstructionID)

            Case 543
                DisplayThisOne = CSAssemblyInstructionFiltering_Case543(SourceWindow, AssemblyID, InstructionID)

            Case 658
                DisplayThisOne = CSAssemblyInstructionFiltering_Case658(SourceWindow, AssemblyID, InstructionID)

            Case 657
                DisplayThisOne = CSAssemblyInstructionFiltering_Case657(SourceWindow, AssemblyID, InstructionID)

            Case 453
                DisplayThisOne = CSAssemblyInstructionFiltering_Case453(SourceWindow, AssemblyID, InstructionID)

            Case 460
                DisplayThisOne = CSAssemblyInstructionFiltering_Case460(SourceWindow, AssemblyID, InstructionID)

            Case 454
                DisplayThisOne = CSAssemblyInstructionFiltering_Case454(SourceWindow, AssemblyID, InstructionID)

            Case 461
                DisplayThisOne = CSAssemblyInstructionFiltering_Case461(SourceWindow, AssemblyID, InstructionID)

            Case 455
                DisplayThisOne = CSAssemblyInstructionFiltering_Case455(SourceWindow, AssemblyID, InstructionID)

            Case 462
                DisplayThisOne = CSAssemblyInstructionFiltering_Case462(SourceWindow, AssemblyID, InstructionID)

            Case 1127
                DisplayThisOne = CSAssemblyInstructionFiltering_Case1127(SourceWindow, AssemblyID, InstructionID)

            Case 865
                DisplayThisOne = CSAssemblyInstructionFiltering_Case865(SourceWindow, AssemblyID, InstructionID)

            Case 662
                DisplayThisOne = CSAssemblyInstructionFiltering_Case662(SourceWindow, AssemblyID, InstructionID)

            Case 429
                DisplayThisOne = CSAssemblyInstructionFiltering_Case429(SourceWindow, AssemblyID, InstructionID)

            Case 439
                DisplayThisOne = CSAssemblyInstructionFiltering_Case439(SourceWindow, AssemblyID, InstructionID)

            Case 525
                DisplayThisOne = CSAssemblyInstructionFiltering_Case525(SourceWindow, AssemblyID, InstructionID)

            ' 113 is the only ID between 112 and 114 not listed in the earlier 91 to 135 area; it
            ' reaches CSAssemblyInstructionFiltering_Case113 from here, so a search limited to
            ' that area would miss it.
            Case 113
                DisplayThisOne = CSAssemblyInstructionFiltering_Case113(SourceWindow, AssemblyID, InstructionID)

            Case 534
                DisplayThisOne = CSAssemblyInstructionFiltering_Case534(SourceWindow, AssemblyID, InstructionID)

            Case 535
                DisplayThisOne = CSAssemblyInstructionFiltering_Case535(SourceWindow, AssemblyID, InstructionID)

            Case 536
                DisplayThisOne = CSAssemblyInstructionFiltering_Case536(SourceWindow, AssemblyID, InstructionID)

            Case 498
                DisplayThisOne = CSAssemblyInstructionFiltering_Case498(SourceWindow, AssemblyID, InstructionID)

            Case 972
                DisplayThisOne = CSAssemblyInstructionFiltering_Case972(SourceWindow, AssemblyID, InstructionID)

            Case 494
                DisplayThisOne = CSAssemblyInstructionFiltering_Case494(SourceWindow, AssemblyID, InstructionID)

            Case 499
                DisplayThisOne = CSAssemblyInstructionFiltering_Case499(SourceWindow, AssemblyID, InstructionID)

            Case 973
                DisplayThisOne = CSAssemblyInstructionFiltering_Case973(SourceWindow, AssemblyID, InstructionID)

            Case 495
                DisplayThisOne = CSAssemblyInstructionFiltering_Case495(SourceWindow, AssemblyID, InstructionID)

            Case 500
                DisplayThisOne = CSAssemblyInstructionFiltering_Case500(SourceWindow, AssemblyID, InstructionID)

            Case 974
                DisplayThisOne = CSAssemblyInstructionFiltering_Case974(SourceWindow, AssemblyID, InstructionID)

            Case 496
                DisplayThisOne = CSAssemblyInstructionFiltering_Case496(SourceWindow, AssemblyID, InstructionID)

            ' The last branch; an InstructionID that has not matched any label up to here, for
            ' example 2000, leaves the Select with DisplayThisOne still True.
            Case 659
                DisplayThisOne = CSAssemblyInstructionFiltering_Case659(SourceWindow, AssemblyID, InstructionID)

        End Select

        ' Single exit after the dispatch: the value is the True default when the window was
        ' present but no label matched, or the matched routine's result otherwise; the earlier
        ' early return is the only other exit.
        Return DisplayThisOne

    End Function 'CSAssemblyInstructionFiltering

#End Region

#End Region

#End Region

End Class 'GeneratedScript_BillOfMaterials
