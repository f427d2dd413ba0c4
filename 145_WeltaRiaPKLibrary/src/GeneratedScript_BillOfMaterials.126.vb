Option Strict Off
Option Explicit On

Imports WeltaRia.ZALDETIAObjectInterface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "ZALDETIA Generated Code -- DO NOT MODIFY!!!"

    ''' <summary>
    ''' Generate the ascii formatted values for each of the instructions associated with the currently
    ''' selected specification of this format associated with the supplied window and configuration 
    ''' number.
    ''' </summary>
    ''' <param name="SourceWindow">AWindow</param>
    ''' <param name="AssemblyID">Integer</param>
    ''' <param name="InstructionID">Integer</param>
    ''' <returns>String</returns>
    Public Overrides Function GetInstructionValue(ByVal SourceWindow As AWindow, _
                                                  ByVal AssemblyID As Integer, _
                                                  ByVal InstructionID As Integer) As String

        ' Checked before any lookup, so no helper is ever called with a missing window. In that
        ' case the result is empty text whatever AssemblyID and InstructionID hold.
        If SourceWindow Is Nothing Then Return String.Empty

        ' Starts as empty text because the Select below has no Case Else. A number with no Case,
        ' such as 2 or 488, leaves this value untouched and the method returns empty text rather
        ' than failing.
        Dim parmValue As String = String.Empty
        ' Cases match by value, not by position, so the order of the lines below has no effect. If
        ' a number were ever listed twice, Visual Basic would run only the first matching Case and
        ' the later one would never be reached. The trailing labels are plain comments, and
        ' nothing checks them against what a helper produces.
        Select Case InstructionID

            ' Each Case calls the helper named GetWindowInstructionValue_Case followed by its own
            ' number. Keep that suffix equal to the Case number when adding a line; nothing checks
            ' the pairing, and a mismatch would print another instruction's text. InstructionID is
            ' passed on unchanged even though the Case already fixes it. AssemblyID is not checked
            ' here, so zero or negative values reach the helper as given.
            Case 524 'Temperature (F)
                parmValue = GetWindowInstructionValue_Case524(SourceWindow, AssemblyID, InstructionID)
            Case 485 'Dependencies Title
                parmValue = GetWindowInstructionValue_Case485(SourceWindow, AssemblyID, InstructionID)
            Case 486 'Dependency Value 1
                parmValue = GetWindowInstructionValue_Case486(SourceWindow, AssemblyID, InstructionID)
            Case 487 'Dependency Value 2
                parmValue = GetWindowInstructionValue_Case487(SourceWindow, AssemblyID, InstructionID)
            Case 23 'Issue Dates Title
                parmValue = GetWindowInstructionValue_Case23(SourceWindow, AssemblyID, InstructionID)
            Case 676 'BoilerPlates Listing of Boilerplate related to study
                parmValue = GetWindowInstructionValue_Case676(SourceWindow, AssemblyID, InstructionID)
            Case 42 'Pressurization Type
                parmValue = GetWindowInstructionValue_Case42(SourceWindow, AssemblyID, InstructionID)
            Case 193 'Deliverable Weight
                parmValue = GetWindowInstructionValue_Case193(SourceWindow, AssemblyID, InstructionID)
            ' Gas numbers do not follow gas order: gas 1 is 213, gas 2 is 210 and gas 3 is 211.
            ' 212 is the curve number and 698 the composed gas 3. Do not derive a gas's number
            ' from its position.
            Case 209 'Pressurization Gases
                parmValue = GetWindowInstructionValue_Case209(SourceWindow, AssemblyID, InstructionID)
            Case 211 'Pressurization Gas 3
                parmValue = GetWindowInstructionValue_Case211(SourceWindow, AssemblyID, InstructionID)
            Case 210 'Pressurization Gas 2
                parmValue = GetWindowInstructionValue_Case210(SourceWindow, AssemblyID, InstructionID)
            ' Dependency values 1, 2 and 4 are 486, 487 and 490, and value 3 is 489 further down.
            ' 488 lies between them but has no Case, so it yields empty text.
            Case 490 'Dependency Value 4
                parmValue = GetWindowInstructionValue_Case490(SourceWindow, AssemblyID, InstructionID)
            ' Attestation questions 22 to 26 are 725 to 729, an offset of 703 (22 + 703 = 725).
            ' Answers and texts do not follow that offset: answer 22 is 697, answer 24 is 711,
            ' answer 25 is 712 and text 22 is 714. So no single offset leads from a question to
            ' its answer or text.
            Case 725 'Attestation Question 22
                parmValue = GetWindowInstructionValue_Case725(SourceWindow, AssemblyID, InstructionID)
            Case 726 'Attestation Question 23
                parmValue = GetWindowInstructionValue_Case726(SourceWindow, AssemblyID, InstructionID)
            Case 727 'Attestation Question 24
                parmValue = GetWindowInstructionValue_Case727(SourceWindow, AssemblyID, InstructionID)
            Case 728 'Attestation Question 25
                parmValue = GetWindowInstructionValue_Case728(SourceWindow, AssemblyID, InstructionID)
            ' Question text 22 stands apart from the questions at 725 to 729. The composed text
            ' for 22 is 929, and 709 is the composed text for question 27. No question 27 has a
            ' Case here.
            Case 714 'Attestation Question Text 22
                parmValue = GetWindowInstructionValue_Case714(SourceWindow, AssemblyID, InstructionID)
            ' The attachment count for question 22 is 930, the composed attachments are 931 and
            ' the nested attachment page is 928. They are separate lookups, so changing one leaves
            ' the others as they were.
            Case 930 'Attestation Question Attachment Count 22
                parmValue = GetWindowInstructionValue_Case930(SourceWindow, AssemblyID, InstructionID)
            Case 691 'CustomerNotes Title
                parmValue = GetWindowInstructionValue_Case691(SourceWindow, AssemblyID, InstructionID)
            Case 445 'Hood
                parmValue = GetWindowInstructionValue_Case445(SourceWindow, AssemblyID, InstructionID)
            Case 528 'Respirability Hood Type
                parmValue = GetWindowInstructionValue_Case528(SourceWindow, AssemblyID, InstructionID)
            Case 681 'Composed Deliverable Respirability Hood
                parmValue = GetWindowInstructionValue_Case681(SourceWindow, AssemblyID, InstructionID)
            Case 547 'Meets ASTM Design Standards Entry
                parmValue = GetWindowInstructionValue_Case547(SourceWindow, AssemblyID, InstructionID)
            Case 548 'Label
                parmValue = GetWindowInstructionValue_Case548(SourceWindow, AssemblyID, InstructionID)
            Case 549 'Flow
                parmValue = GetWindowInstructionValue_Case549(SourceWindow, AssemblyID, InstructionID)
            Case 550 'Maximum Flow
                parmValue = GetWindowInstructionValue_Case550(SourceWindow, AssemblyID, InstructionID)
            Case 1120 'Delivery Address Organization
                parmValue = GetWindowInstructionValue_Case1120(SourceWindow, AssemblyID, InstructionID)
            Case 1118 'Delivery First Name
                parmValue = GetWindowInstructionValue_Case1118(SourceWindow, AssemblyID, InstructionID)
            Case 1119 'Delivery Last Name
                parmValue = GetWindowInstructionValue_Case1119(SourceWindow, AssemblyID, InstructionID)
            Case 1121 'Delivery Attention Line Text
                parmValue = GetWindowInstructionValue_Case1121(SourceWindow, AssemblyID, InstructionID)
            Case 970 'Update Date
                parmValue = GetWindowInstructionValue_Case970(SourceWindow, AssemblyID, InstructionID)
            Case 223 'Approved Respirability Protection Factor Date
                parmValue = GetWindowInstructionValue_Case223(SourceWindow, AssemblyID, InstructionID)
            Case 222 'Approved Respirability Protection Factor Entry
                parmValue = GetWindowInstructionValue_Case222(SourceWindow, AssemblyID, InstructionID)
            Case 432 'Q-Fit Deliverable
                parmValue = GetWindowInstructionValue_Case432(SourceWindow, AssemblyID, InstructionID)
            ' 623 has a similar question label and 624 is the matching entry. All three are
            ' separate lookups.
            Case 625 'Oven Temp Correction - Question
                parmValue = GetWindowInstructionValue_Case625(SourceWindow, AssemblyID, InstructionID)
            Case 239 'Customer Notes Type
                parmValue = GetWindowInstructionValue_Case239(SourceWindow, AssemblyID, InstructionID)
            Case 540 'Composed Customer Notes Entry
                parmValue = GetWindowInstructionValue_Case540(SourceWindow, AssemblyID, InstructionID)
            Case 262 'Frequency Of Calibration - From the Deliverable Entity
                parmValue = GetWindowInstructionValue_Case262(SourceWindow, AssemblyID, InstructionID)
            Case 479 'To Be Used With Q Struct
                parmValue = GetWindowInstructionValue_Case479(SourceWindow, AssemblyID, InstructionID)
            Case 476 'All Test Parameters Met Question
                parmValue = GetWindowInstructionValue_Case476(SourceWindow, AssemblyID, InstructionID)
            Case 663 'Job Notes Title
                parmValue = GetWindowInstructionValue_Case663(SourceWindow, AssemblyID, InstructionID)
            Case 687 'Deliver To Title
                parmValue = GetWindowInstructionValue_Case687(SourceWindow, AssemblyID, InstructionID)
            Case 1000 'Draft Status
                parmValue = GetWindowInstructionValue_Case1000(SourceWindow, AssemblyID, InstructionID)
            Case 475 'Report Date
                parmValue = GetWindowInstructionValue_Case475(SourceWindow, AssemblyID, InstructionID)
            Case 700 'Deliverer is the Laboratory Director
                parmValue = GetWindowInstructionValue_Case700(SourceWindow, AssemblyID, InstructionID)
            Case 302 'Approved Blocks
                parmValue = GetWindowInstructionValue_Case302(SourceWindow, AssemblyID, InstructionID)
            Case 827 'Bill to Organization Name
                parmValue = GetWindowInstructionValue_Case827(SourceWindow, AssemblyID, InstructionID)
            Case 1130 'ASTM Chapter Header
                parmValue = GetWindowInstructionValue_Case1130(SourceWindow, AssemblyID, InstructionID)
            Case 1048 'CustomerCode addEntity
                parmValue = GetWindowInstructionValue_Case1048(SourceWindow, AssemblyID, InstructionID)
            Case 409 'ZALDETIA Accreditation Institute Entry
                parmValue = GetWindowInstructionValue_Case409(SourceWindow, AssemblyID, InstructionID)
            ' The organization fields cover every number from 1065 to 1081, but the Cases are
            ' listed out of numeric order. Search by number, not by position, before adding or
            ' removing one.
            Case 1068 'Address Line 1
                parmValue = GetWindowInstructionValue_Case1068(SourceWindow, AssemblyID, InstructionID)
            Case 1067 'Organization Code
                parmValue = GetWindowInstructionValue_Case1067(SourceWindow, AssemblyID, InstructionID)
            Case 1065 'Organization Business Prefix
                parmValue = GetWindowInstructionValue_Case1065(SourceWindow, AssemblyID, InstructionID)
            Case 1074 'Organization Website
                parmValue = GetWindowInstructionValue_Case1074(SourceWindow, AssemblyID, InstructionID)
            Case 1072 'Organization Code Extension
                parmValue = GetWindowInstructionValue_Case1072(SourceWindow, AssemblyID, InstructionID)
            Case 1079 'Postal Code
                parmValue = GetWindowInstructionValue_Case1079(SourceWindow, AssemblyID, InstructionID)
            Case 1077 'City
                parmValue = GetWindowInstructionValue_Case1077(SourceWindow, AssemblyID, InstructionID)
            Case 1069 'Organization Name
                parmValue = GetWindowInstructionValue_Case1069(SourceWindow, AssemblyID, InstructionID)
            Case 1081 'Address Line 2
                parmValue = GetWindowInstructionValue_Case1081(SourceWindow, AssemblyID, InstructionID)
            Case 1066 'Organization ID
                parmValue = GetWindowInstructionValue_Case1066(SourceWindow, AssemblyID, InstructionID)
            Case 1075 'State
                parmValue = GetWindowInstructionValue_Case1075(SourceWindow, AssemblyID, InstructionID)
            Case 1073 'Business Unit
                parmValue = GetWindowInstructionValue_Case1073(SourceWindow, AssemblyID, InstructionID)
            Case 1080 'Country
                parmValue = GetWindowInstructionValue_Case1080(SourceWindow, AssemblyID, InstructionID)
            ' Latitude and longitude are separate lookups, 1078 and 1076, and come back as text
            ' like every other instruction. No numeric check or format is applied here.
            Case 1078 'Latitude
                parmValue = GetWindowInstructionValue_Case1078(SourceWindow, AssemblyID, InstructionID)
            Case 1076 'Longitude
                parmValue = GetWindowInstructionValue_Case1076(SourceWindow, AssemblyID, InstructionID)
            Case 1070 'Organization Attention Line Text
                parmValue = GetWindowInstructionValue_Case1070(SourceWindow, AssemblyID, InstructionID)
            Case 1071 'Organization Name Extension
                parmValue = GetWindowInstructionValue_Case1071(SourceWindow, AssemblyID, InstructionID)
            Case 933 'Bill to Information Available
                parmValue = GetWindowInstructionValue_Case933(SourceWindow, AssemblyID, InstructionID)
            Case 734 'Federal Sample Number
                parmValue = GetWindowInstructionValue_Case734(SourceWindow, AssemblyID, InstructionID)
            Case 733 'State Sample Number
                parmValue = GetWindowInstructionValue_Case733(SourceWindow, AssemblyID, InstructionID)
            Case 15 'Organization Information
                parmValue = GetWindowInstructionValue_Case15(SourceWindow, AssemblyID, InstructionID)
            ' Also the label of 430; the two numbers call different helpers and are changed
            ' separately.
            Case 655 'Deliverable Specification
                parmValue = GetWindowInstructionValue_Case655(SourceWindow, AssemblyID, InstructionID)
            Case 220 'Gas Meter Predetermined Flow Rate Date
                parmValue = GetWindowInstructionValue_Case220(SourceWindow, AssemblyID, InstructionID)
            Case 221 'Approved Flow Rate Date
                parmValue = GetWindowInstructionValue_Case221(SourceWindow, AssemblyID, InstructionID)
            ' The minimum sample volume is 571 and the maximum is 552, listed far apart. Nothing
            ' here checks that the minimum does not exceed the maximum.
            Case 571 'ACGIH Sample Volume Min (L)
                parmValue = GetWindowInstructionValue_Case571(SourceWindow, AssemblyID, InstructionID)
            Case 677 'Contact Notes
                parmValue = GetWindowInstructionValue_Case677(SourceWindow, AssemblyID, InstructionID)
            Case 1050 'Contact Type
                parmValue = GetWindowInstructionValue_Case1050(SourceWindow, AssemblyID, InstructionID)
            Case 1088 'Contact First Name
                parmValue = GetWindowInstructionValue_Case1088(SourceWindow, AssemblyID, InstructionID)
            Case 1089 'Contact Middle Name
                parmValue = GetWindowInstructionValue_Case1089(SourceWindow, AssemblyID, InstructionID)
            Case 1091 'Contact Suffix
                parmValue = GetWindowInstructionValue_Case1091(SourceWindow, AssemblyID, InstructionID)
            ' The label 'Work Phone' also sits on 1056 and 1084. Each number calls its own helper,
            ' so pick the number, not the label, when changing what a report prints.
            Case 1086 'Work Phone
                parmValue = GetWindowInstructionValue_Case1086(SourceWindow, AssemblyID, InstructionID)
            Case 1090 'Contact Last Name
                parmValue = GetWindowInstructionValue_Case1090(SourceWindow, AssemblyID, InstructionID)
            Case 1092 'Contact Title
                parmValue = GetWindowInstructionValue_Case1092(SourceWindow, AssemblyID, InstructionID)
            Case 1093 'Job Function
                parmValue = GetWindowInstructionValue_Case1093(SourceWindow, AssemblyID, InstructionID)
            ' 'Work Email' is also the label of 1085. The two numbers reach different helpers.
            Case 1101 'Work Email
                parmValue = GetWindowInstructionValue_Case1101(SourceWindow, AssemblyID, InstructionID)
            Case 1100 'Alternate Phone
                parmValue = GetWindowInstructionValue_Case1100(SourceWindow, AssemblyID, InstructionID)
            ' 1102 lies inside the contact run from 1086 to 1105 but has no Case, so it returns
            ' empty text.
            Case 1105 'Contact Extension
                parmValue = GetWindowInstructionValue_Case1105(SourceWindow, AssemblyID, InstructionID)
            Case 1095 'Contact Name Prefix
                parmValue = GetWindowInstructionValue_Case1095(SourceWindow, AssemblyID, InstructionID)
            Case 1094 'Initials
                parmValue = GetWindowInstructionValue_Case1094(SourceWindow, AssemblyID, InstructionID)
            Case 1099 'Fax Number
                parmValue = GetWindowInstructionValue_Case1099(SourceWindow, AssemblyID, InstructionID)
            Case 1087 'Secondary Contact Email
                parmValue = GetWindowInstructionValue_Case1087(SourceWindow, AssemblyID, InstructionID)
            Case 1098 'Work Address Line 2
                parmValue = GetWindowInstructionValue_Case1098(SourceWindow, AssemblyID, InstructionID)
            Case 1096 'Permissions
                parmValue = GetWindowInstructionValue_Case1096(SourceWindow, AssemblyID, InstructionID)
            Case 1097 'Work Address Line 1
                parmValue = GetWindowInstructionValue_Case1097(SourceWindow, AssemblyID, InstructionID)
            Case 1104 'Work City
                parmValue = GetWindowInstructionValue_Case1104(SourceWindow, AssemblyID, InstructionID)
            Case 1103 'Work State
                parmValue = GetWindowInstructionValue_Case1103(SourceWindow, AssemblyID, InstructionID)
            Case 672 'Approval Signature Assembly
                parmValue = GetWindowInstructionValue_Case672(SourceWindow, AssemblyID, InstructionID)
            Case 1111 'Approved Attachments Exist
                parmValue = GetWindowInstructionValue_Case1111(SourceWindow, AssemblyID, InstructionID)
            Case 200 'Primary Reference Type
                parmValue = GetWindowInstructionValue_Case200(SourceWindow, AssemblyID, InstructionID)
            Case 701 'Mold Notes Historical Title
                parmValue = GetWindowInstructionValue_Case701(SourceWindow, AssemblyID, InstructionID)
            Case 729 'Attestation Question 26
                parmValue = GetWindowInstructionValue_Case729(SourceWindow, AssemblyID, InstructionID)
            Case 1037 'Deliverable Qc Notes
                parmValue = GetWindowInstructionValue_Case1037(SourceWindow, AssemblyID, InstructionID)
            Case 1114 'Delivery Work Address Line 2
                parmValue = GetWindowInstructionValue_Case1114(SourceWindow, AssemblyID, InstructionID)
            Case 541 'Total Particles Counted
                parmValue = GetWindowInstructionValue_Case541(SourceWindow, AssemblyID, InstructionID)
            Case 716 'Analytical Mode
                parmValue = GetWindowInstructionValue_Case716(SourceWindow, AssemblyID, InstructionID)
            Case 668 'Deliverable Proced Calibration
                parmValue = GetWindowInstructionValue_Case668(SourceWindow, AssemblyID, InstructionID)
            Case 669 'Deliverable Frequency Calibration
                parmValue = GetWindowInstructionValue_Case669(SourceWindow, AssemblyID, InstructionID)
            Case 667 'Deliverable Spec Calibration
                parmValue = GetWindowInstructionValue_Case667(SourceWindow, AssemblyID, InstructionID)
            Case 1083 'Composed Deliverable KV
                parmValue = GetWindowInstructionValue_Case1083(SourceWindow, AssemblyID, InstructionID)
            Case 427 'Analytical Unit 1
                parmValue = GetWindowInstructionValue_Case427(SourceWindow, AssemblyID, InstructionID)
            Case 31 'Custom Header
                parmValue = GetWindowInstructionValue_Case31(SourceWindow, AssemblyID, InstructionID)
            Case 258 'Reporting Limit
                parmValue = GetWindowInstructionValue_Case258(SourceWindow, AssemblyID, InstructionID)
            Case 538 'Origin of the Vibration Standard
                parmValue = GetWindowInstructionValue_Case538(SourceWindow, AssemblyID, InstructionID)
            Case 30 'Sampling Info Title
                parmValue = GetWindowInstructionValue_Case30(SourceWindow, AssemblyID, InstructionID)
            Case 897 'Radioactivity Title
                parmValue = GetWindowInstructionValue_Case897(SourceWindow, AssemblyID, InstructionID)
            Case 45 'Sampling Method
                parmValue = GetWindowInstructionValue_Case45(SourceWindow, AssemblyID, InstructionID)
            Case 263 'Radioactivity Type
                parmValue = GetWindowInstructionValue_Case263(SourceWindow, AssemblyID, InstructionID)
            Case 35 'Sampling Method Context
                parmValue = GetWindowInstructionValue_Case35(SourceWindow, AssemblyID, InstructionID)
            Case 705 'Mold Notes Sampler Notes
                parmValue = GetWindowInstructionValue_Case705(SourceWindow, AssemblyID, InstructionID)
            Case 265 'Explanation Text
                parmValue = GetWindowInstructionValue_Case265(SourceWindow, AssemblyID, InstructionID)
            Case 22 'Parameters Title
                parmValue = GetWindowInstructionValue_Case22(SourceWindow, AssemblyID, InstructionID)
            Case 16 'Analysis Coc
                parmValue = GetWindowInstructionValue_Case16(SourceWindow, AssemblyID, InstructionID)
            Case 244 'Dev Rel Humidity Unit
                parmValue = GetWindowInstructionValue_Case244(SourceWindow, AssemblyID, InstructionID)
            Case 203 'Minimum Flow Question
                parmValue = GetWindowInstructionValue_Case203(SourceWindow, AssemblyID, InstructionID)
            Case 17 'Date Of Sample
                parmValue = GetWindowInstructionValue_Case17(SourceWindow, AssemblyID, InstructionID)
            Case 931 'Composed Attestation Question Attachments 22
                parmValue = GetWindowInstructionValue_Case931(SourceWindow, AssemblyID, InstructionID)
            Case 513 'Composed Deliverable NIOSH563 Size Fraction
                parmValue = GetWindowInstructionValue_Case513(SourceWindow, AssemblyID, InstructionID)
            Case 509 'Composed Deliverable GTIN
                parmValue = GetWindowInstructionValue_Case509(SourceWindow, AssemblyID, InstructionID)
            Case 514 'Composed Deliverable Sieve Type
                parmValue = GetWindowInstructionValue_Case514(SourceWindow, AssemblyID, InstructionID)
            Case 510 'Composed Deliverable Sieve Level
                parmValue = GetWindowInstructionValue_Case510(SourceWindow, AssemblyID, InstructionID)
            Case 515 'Composed Deliverable Sieve Diameter
                parmValue = GetWindowInstructionValue_Case515(SourceWindow, AssemblyID, InstructionID)
            Case 511 'Composed Deliverable Collection Device Type
                parmValue = GetWindowInstructionValue_Case511(SourceWindow, AssemblyID, InstructionID)
            Case 516 'Composed Deliverable Collection Device Size
                parmValue = GetWindowInstructionValue_Case516(SourceWindow, AssemblyID, InstructionID)
            Case 512 'Composed Deliverable Fungal Culture
                parmValue = GetWindowInstructionValue_Case512(SourceWindow, AssemblyID, InstructionID)
            Case 13 'Sign Off Block
                parmValue = GetWindowInstructionValue_Case13(SourceWindow, AssemblyID, InstructionID)
            Case 27 'Page Info
                parmValue = GetWindowInstructionValue_Case27(SourceWindow, AssemblyID, InstructionID)
            Case 14 'Job Info
                parmValue = GetWindowInstructionValue_Case14(SourceWindow, AssemblyID, InstructionID)
            Case 467 'Deviations Introduction
                parmValue = GetWindowInstructionValue_Case467(SourceWindow, AssemblyID, InstructionID)
            Case 801 'Deliverable Constituent Parameters
                parmValue = GetWindowInstructionValue_Case801(SourceWindow, AssemblyID, InstructionID)
            Case 957 'Deliverable Pe Cas Codes
                parmValue = GetWindowInstructionValue_Case957(SourceWindow, AssemblyID, InstructionID)
            Case 577 'Contaminant 3 Affected
                parmValue = GetWindowInstructionValue_Case577(SourceWindow, AssemblyID, InstructionID)
            Case 576 'Contaminant 2 Affected
                parmValue = GetWindowInstructionValue_Case576(SourceWindow, AssemblyID, InstructionID)
            Case 250 'Sampled Location
                parmValue = GetWindowInstructionValue_Case250(SourceWindow, AssemblyID, InstructionID)
            Case 774 'Lab ID - Asbestos
                parmValue = GetWindowInstructionValue_Case774(SourceWindow, AssemblyID, InstructionID)
            Case 1135 'Deliverable PeSize Value TWA MinCount
                parmValue = GetWindowInstructionValue_Case1135(SourceWindow, AssemblyID, InstructionID)
            Case 469 'Procedure Deviations
                parmValue = GetWindowInstructionValue_Case469(SourceWindow, AssemblyID, InstructionID)
            Case 756 'Customer Provided Identifier
                parmValue = GetWindowInstructionValue_Case756(SourceWindow, AssemblyID, InstructionID)
            ' Contaminants 1 to 5 Affected are the consecutive numbers 575 to 579, though 579 is
            ' listed far below.
            Case 575 'Contaminant 1 Affected
                parmValue = GetWindowInstructionValue_Case575(SourceWindow, AssemblyID, InstructionID)
            Case 771 'Start With Sample On
                parmValue = GetWindowInstructionValue_Case771(SourceWindow, AssemblyID, InstructionID)
            Case 773 'Start With Line On
                parmValue = GetWindowInstructionValue_Case773(SourceWindow, AssemblyID, InstructionID)
            Case 1134 'Deliverable Pe Value Noncontinuous
                parmValue = GetWindowInstructionValue_Case1134(SourceWindow, AssemblyID, InstructionID)
            Case 775 'Skip To Analysis Area
                parmValue = GetWindowInstructionValue_Case775(SourceWindow, AssemblyID, InstructionID)
            Case 1136 'Deliverable Constituent Paragraph Data Instruction
                parmValue = GetWindowInstructionValue_Case1136(SourceWindow, AssemblyID, InstructionID)
            Case 871 'Deliverable Composed Air Radon Source Type
                parmValue = GetWindowInstructionValue_Case871(SourceWindow, AssemblyID, InstructionID)
            Case 1049 'Address Line Text1
                parmValue = GetWindowInstructionValue_Case1049(SourceWindow, AssemblyID, InstructionID)
            Case 616 'Job Number
                parmValue = GetWindowInstructionValue_Case616(SourceWindow, AssemblyID, InstructionID)
            Case 909 'Customer Provided Identifier Listing
                parmValue = GetWindowInstructionValue_Case909(SourceWindow, AssemblyID, InstructionID)
            Case 1053 'Address Line Appendix Text 2
                parmValue = GetWindowInstructionValue_Case1053(SourceWindow, AssemblyID, InstructionID)
            Case 573 'Sample Low Noncontinuous - Metals
                parmValue = GetWindowInstructionValue_Case573(SourceWindow, AssemblyID, InstructionID)
            Case 1057 'Contact Name
                parmValue = GetWindowInstructionValue_Case1057(SourceWindow, AssemblyID, InstructionID)
            Case 1054 'Address Line Appendix Text 3
                parmValue = GetWindowInstructionValue_Case1054(SourceWindow, AssemblyID, InstructionID)
            Case 911 'Completed On Line Entry
                parmValue = GetWindowInstructionValue_Case911(SourceWindow, AssemblyID, InstructionID)
            Case 910 'Completed On Sample Entry
                parmValue = GetWindowInstructionValue_Case910(SourceWindow, AssemblyID, InstructionID)
            ' This Case has no label. What it prints is defined only by its helper, which is named
            ' by its number like every other.
            Case 1058
                parmValue = GetWindowInstructionValue_Case1058(SourceWindow, AssemblyID, InstructionID)
            ' Same label as 1084 and 1086, with a different helper for each number.
            Case 1056 'Work Phone
                parmValue = GetWindowInstructionValue_Case1056(SourceWindow, AssemblyID, InstructionID)
            Case 907 'Start With Sample Entity
                parmValue = GetWindowInstructionValue_Case907(SourceWindow, AssemblyID, InstructionID)
            Case 908 'Start With Line Entity
                parmValue = GetWindowInstructionValue_Case908(SourceWindow, AssemblyID, InstructionID)
            Case 572 'Sample Low - Metals
                parmValue = GetWindowInstructionValue_Case572(SourceWindow, AssemblyID, InstructionID)
            Case 473 'Deviations Limited To Analysis
                parmValue = GetWindowInstructionValue_Case473(SourceWindow, AssemblyID, InstructionID)
            Case 688 'Subcontractor Information
                parmValue = GetWindowInstructionValue_Case688(SourceWindow, AssemblyID, InstructionID)
            Case 578 'Contaminant 4 Affected
                parmValue = GetWindowInstructionValue_Case578(SourceWindow, AssemblyID, InstructionID)
            Case 26 'Analysis Info
                parmValue = GetWindowInstructionValue_Case26(SourceWindow, AssemblyID, InstructionID)
            Case 769 'Lab ID - Silica
                parmValue = GetWindowInstructionValue_Case769(SourceWindow, AssemblyID, InstructionID)
            Case 768 'Job Number Formatted - Silica
                parmValue = GetWindowInstructionValue_Case768(SourceWindow, AssemblyID, InstructionID)
            Case 770 'Lab ID - Silica Assembly
                parmValue = GetWindowInstructionValue_Case770(SourceWindow, AssemblyID, InstructionID)
            Case 471 'Omission Scenarios
                parmValue = GetWindowInstructionValue_Case471(SourceWindow, AssemblyID, InstructionID)
            Case 586 'Deliverable Spec Column
                parmValue = GetWindowInstructionValue_Case586(SourceWindow, AssemblyID, InstructionID)
            Case 574 'Sample Low Continuous - Metals
                parmValue = GetWindowInstructionValue_Case574(SourceWindow, AssemblyID, InstructionID)
            Case 480 'Omission Header
                parmValue = GetWindowInstructionValue_Case480(SourceWindow, AssemblyID, InstructionID)
            Case 872 'Sample Condition Humidity
                parmValue = GetWindowInstructionValue_Case872(SourceWindow, AssemblyID, InstructionID)
            Case 929 'Composed Attestation Question Text 22
                parmValue = GetWindowInstructionValue_Case929(SourceWindow, AssemblyID, InstructionID)
            Case 470 'Breakdown Scenarios
                parmValue = GetWindowInstructionValue_Case470(SourceWindow, AssemblyID, InstructionID)
            Case 251 'Sample Data Title
                parmValue = GetWindowInstructionValue_Case251(SourceWindow, AssemblyID, InstructionID)
            Case 256 'Calculations
                parmValue = GetWindowInstructionValue_Case256(SourceWindow, AssemblyID, InstructionID)
            Case 590 'Location Type
                parmValue = GetWindowInstructionValue_Case590(SourceWindow, AssemblyID, InstructionID)
            Case 253 'Sample Name
                parmValue = GetWindowInstructionValue_Case253(SourceWindow, AssemblyID, InstructionID)
            Case 868 'Deliverable Composed Air Sample Temp
                parmValue = GetWindowInstructionValue_Case868(SourceWindow, AssemblyID, InstructionID)
            Case 252 'Sample Description
                parmValue = GetWindowInstructionValue_Case252(SourceWindow, AssemblyID, InstructionID)
            Case 254 'Sample Comments
                parmValue = GetWindowInstructionValue_Case254(SourceWindow, AssemblyID, InstructionID)
            Case 255 'Sample Rack
                parmValue = GetWindowInstructionValue_Case255(SourceWindow, AssemblyID, InstructionID)
            Case 870 'Air Sample Liquid Concentration Unit Type
                parmValue = GetWindowInstructionValue_Case870(SourceWindow, AssemblyID, InstructionID)
            Case 1124 'Composed Line Paragraph Data
                parmValue = GetWindowInstructionValue_Case1124(SourceWindow, AssemblyID, InstructionID)
            Case 1044 'Deliverable's Creator
                parmValue = GetWindowInstructionValue_Case1044(SourceWindow, AssemblyID, InstructionID)
            Case 894 'Concentration Detection Title
                parmValue = GetWindowInstructionValue_Case894(SourceWindow, AssemblyID, InstructionID)
            Case 895 'Concentration Detection
                parmValue = GetWindowInstructionValue_Case895(SourceWindow, AssemblyID, InstructionID)
            Case 869 'Air Sample Liquid Concentration Value
                parmValue = GetWindowInstructionValue_Case869(SourceWindow, AssemblyID, InstructionID)
            Case 678 'Notes For the Analyst
                parmValue = GetWindowInstructionValue_Case678(SourceWindow, AssemblyID, InstructionID)
            Case 875 'Client Description
                parmValue = GetWindowInstructionValue_Case875(SourceWindow, AssemblyID, InstructionID)
            Case 874 'Description Added
                parmValue = GetWindowInstructionValue_Case874(SourceWindow, AssemblyID, InstructionID)
            Case 876 'Field Blank
                parmValue = GetWindowInstructionValue_Case876(SourceWindow, AssemblyID, InstructionID)
            Case 1052 'Attestation Contact Name
                parmValue = GetWindowInstructionValue_Case1052(SourceWindow, AssemblyID, InstructionID)
            Case 873 'Sample Condition Pressure
                parmValue = GetWindowInstructionValue_Case873(SourceWindow, AssemblyID, InstructionID)
            Case 878 'Comments
                parmValue = GetWindowInstructionValue_Case878(SourceWindow, AssemblyID, InstructionID)
            Case 877 'Sample Data for the Approved Sample
                parmValue = GetWindowInstructionValue_Case877(SourceWindow, AssemblyID, InstructionID)
            Case 953 'Composed Deliverable Spec Column
                parmValue = GetWindowInstructionValue_Case953(SourceWindow, AssemblyID, InstructionID)
            Case 952 'Deliverable Spec Column Formatted
                parmValue = GetWindowInstructionValue_Case952(SourceWindow, AssemblyID, InstructionID)
            Case 954
                parmValue = GetWindowInstructionValue_Case954(SourceWindow, AssemblyID, InstructionID)
            Case 968 'Composed Deliverable Header Formatted
                parmValue = GetWindowInstructionValue_Case968(SourceWindow, AssemblyID, InstructionID)
            Case 951
                parmValue = GetWindowInstructionValue_Case951(SourceWindow, AssemblyID, InstructionID)
            Case 891 'Reporting Notes
                parmValue = GetWindowInstructionValue_Case891(SourceWindow, AssemblyID, InstructionID)
            Case 537 'Origin Of Classification Guide
                parmValue = GetWindowInstructionValue_Case537(SourceWindow, AssemblyID, InstructionID)
            Case 1002 'Particulate Sample Type 2
                parmValue = GetWindowInstructionValue_Case1002(SourceWindow, AssemblyID, InstructionID)
            Case 648 'Current Method
                parmValue = GetWindowInstructionValue_Case648(SourceWindow, AssemblyID, InstructionID)
            Case 28 'Sampling Info
                parmValue = GetWindowInstructionValue_Case28(SourceWindow, AssemblyID, InstructionID)
            Case 654 'Drying Standard
                parmValue = GetWindowInstructionValue_Case654(SourceWindow, AssemblyID, InstructionID)
            Case 653 'Drying Method
                parmValue = GetWindowInstructionValue_Case653(SourceWindow, AssemblyID, InstructionID)
            Case 428 'Q-Fitt Analytical Unit
                parmValue = GetWindowInstructionValue_Case428(SourceWindow, AssemblyID, InstructionID)
            Case 703 'Particulate Sample Type
                parmValue = GetWindowInstructionValue_Case703(SourceWindow, AssemblyID, InstructionID)
            ' Volumes 721 and 722, areas 720, 723 and 724, and weights 717 to 719 each have their
            ' own lookup. This method converts no units, so changing one unit's text does not
            ' change the others.
            Case 721 'Volume Gallons
                parmValue = GetWindowInstructionValue_Case721(SourceWindow, AssemblyID, InstructionID)
            Case 722 'Volume Liters
                parmValue = GetWindowInstructionValue_Case722(SourceWindow, AssemblyID, InstructionID)
            Case 723 'Area in2
                parmValue = GetWindowInstructionValue_Case723(SourceWindow, AssemblyID, InstructionID)
            Case 724 'Area ft2
                parmValue = GetWindowInstructionValue_Case724(SourceWindow, AssemblyID, InstructionID)
            ' 641 carries nearly the same label with its own helper. The two numbers are separate
            ' lookups.
            Case 442 'SampleCondition Size
                parmValue = GetWindowInstructionValue_Case442(SourceWindow, AssemblyID, InstructionID)
            Case 702 'Mold Notes Sender Notes
                parmValue = GetWindowInstructionValue_Case702(SourceWindow, AssemblyID, InstructionID)
            Case 717 'Weight (oz)
                parmValue = GetWindowInstructionValue_Case717(SourceWindow, AssemblyID, InstructionID)
            Case 718 'Weight (g)
                parmValue = GetWindowInstructionValue_Case718(SourceWindow, AssemblyID, InstructionID)
            Case 719 'Weight (kg)
                parmValue = GetWindowInstructionValue_Case719(SourceWindow, AssemblyID, InstructionID)
            Case 720 'Area YD2
                parmValue = GetWindowInstructionValue_Case720(SourceWindow, AssemblyID, InstructionID)
            Case 32 'Sampling Date Info
                parmValue = GetWindowInstructionValue_Case32(SourceWindow, AssemblyID, InstructionID)
            Case 257 'Results
                parmValue = GetWindowInstructionValue_Case257(SourceWindow, AssemblyID, InstructionID)
            Case 539 'Standard Deviation
                parmValue = GetWindowInstructionValue_Case539(SourceWindow, AssemblyID, InstructionID)
            Case 29 'Sampling Info Flag
                parmValue = GetWindowInstructionValue_Case29(SourceWindow, AssemblyID, InstructionID)
            Case 898 'Radioactivity
                parmValue = GetWindowInstructionValue_Case898(SourceWindow, AssemblyID, InstructionID)
            Case 232 'Custom Info
                parmValue = GetWindowInstructionValue_Case232(SourceWindow, AssemblyID, InstructionID)
            Case 264 'Mineral Type
                parmValue = GetWindowInstructionValue_Case264(SourceWindow, AssemblyID, InstructionID)
            Case 34 'Sampling Eid
                parmValue = GetWindowInstructionValue_Case34(SourceWindow, AssemblyID, InstructionID)
            Case 704 'Attestation Info
                parmValue = GetWindowInstructionValue_Case704(SourceWindow, AssemblyID, InstructionID)
            Case 266 'Reported Constituents
                parmValue = GetWindowInstructionValue_Case266(SourceWindow, AssemblyID, InstructionID)
            Case 709 'Composed Attestation Question Text 27
                parmValue = GetWindowInstructionValue_Case709(SourceWindow, AssemblyID, InstructionID)
            Case 186 'Spec Type
                parmValue = GetWindowInstructionValue_Case186(SourceWindow, AssemblyID, InstructionID)
            Case 698 'Composed Pressurization Gas 3
                parmValue = GetWindowInstructionValue_Case698(SourceWindow, AssemblyID, InstructionID)
            Case 624 'Oven Temp Correction - Entry
                parmValue = GetWindowInstructionValue_Case624(SourceWindow, AssemblyID, InstructionID)
            Case 679 'Secondary Information
                parmValue = GetWindowInstructionValue_Case679(SourceWindow, AssemblyID, InstructionID)
            Case 48 'Definitions
                parmValue = GetWindowInstructionValue_Case48(SourceWindow, AssemblyID, InstructionID)
            ' Calibration report parts 56 to 61 follow the same six-part order as the isocyanate
            ' parts 49 to 54 below. That order is title, intro, data, delivery intro, limited use
            ' and signature. The two runs are seven apart, so the isocyanate intro 50 pairs with
            ' the calibration intro 57. Each part still has its own helper.
            Case 56 'Calibration Report Title
                parmValue = GetWindowInstructionValue_Case56(SourceWindow, AssemblyID, InstructionID)
            Case 57 'Calibration Report Intro
                parmValue = GetWindowInstructionValue_Case57(SourceWindow, AssemblyID, InstructionID)
            Case 58 'Calibration Report Data
                parmValue = GetWindowInstructionValue_Case58(SourceWindow, AssemblyID, InstructionID)
            Case 59 'Calibration Report Delivery Intro & CoC Questions
                parmValue = GetWindowInstructionValue_Case59(SourceWindow, AssemblyID, InstructionID)
            Case 60 'Calibration Report Limited Use
                parmValue = GetWindowInstructionValue_Case60(SourceWindow, AssemblyID, InstructionID)
            Case 61 'Calibration Report Signature
                parmValue = GetWindowInstructionValue_Case61(SourceWindow, AssemblyID, InstructionID)
            Case 49 'Isocyanate Report Title
                parmValue = GetWindowInstructionValue_Case49(SourceWindow, AssemblyID, InstructionID)
            Case 50 'Isocyanate Report Intro
                parmValue = GetWindowInstructionValue_Case50(SourceWindow, AssemblyID, InstructionID)
            Case 51 'Isocyanate Report Data
                parmValue = GetWindowInstructionValue_Case51(SourceWindow, AssemblyID, InstructionID)
            Case 52 'Isocyanate Report Delivery Intro & CoC Questions
                parmValue = GetWindowInstructionValue_Case52(SourceWindow, AssemblyID, InstructionID)
            Case 53 'Isocyanate Report Limited Use
                parmValue = GetWindowInstructionValue_Case53(SourceWindow, AssemblyID, InstructionID)
            Case 54 'Isocyanate Report Signature
                parmValue = GetWindowInstructionValue_Case54(SourceWindow, AssemblyID, InstructionID)
            Case 55 'CCRA Header
                parmValue = GetWindowInstructionValue_Case55(SourceWindow, AssemblyID, InstructionID)
            Case 355 'Bioaerosol Additional Information
                parmValue = GetWindowInstructionValue_Case355(SourceWindow, AssemblyID, InstructionID)
            Case 383 'Lab ID
                parmValue = GetWindowInstructionValue_Case383(SourceWindow, AssemblyID, InstructionID)
            ' Tracking report parts use 62 and 69 to 75. The numbers 63 to 68 between them belong
            ' to microorganism reports listed below, and 76 has no Case, so it returns empty text.
            Case 62 'Tracking Methods and Devices Reports Title
                parmValue = GetWindowInstructionValue_Case62(SourceWindow, AssemblyID, InstructionID)
            Case 69 'Tracking Methods and Devices Reports Composed Blank Result Data
                parmValue = GetWindowInstructionValue_Case69(SourceWindow, AssemblyID, InstructionID)
            Case 70 'Tracking Methods and Devices Reports Composed Blank Project Data
                parmValue = GetWindowInstructionValue_Case70(SourceWindow, AssemblyID, InstructionID)
            Case 71 'Tracking Methods and Devices Reports Limited Use Doc
                parmValue = GetWindowInstructionValue_Case71(SourceWindow, AssemblyID, InstructionID)
            Case 72 'Tracking Methods and Devices Reports Limited Use Doc Title
                parmValue = GetWindowInstructionValue_Case72(SourceWindow, AssemblyID, InstructionID)
            ' 73 and 74 repeat the labels of 71 and 72 but call their own helpers. Editing one
            ' pair leaves the other pair as it was.
            Case 73 'Tracking Methods and Devices Reports Limited Use Doc
                parmValue = GetWindowInstructionValue_Case73(SourceWindow, AssemblyID, InstructionID)
            Case 74 'Tracking Methods and Devices Reports Limited Use Doc Title
                parmValue = GetWindowInstructionValue_Case74(SourceWindow, AssemblyID, InstructionID)
            Case 75 'Tracking Methods and Devices Reports Laboratory Liaison
                parmValue = GetWindowInstructionValue_Case75(SourceWindow, AssemblyID, InstructionID)
            ' Bioaerosol parts 77 to 84 are consecutive. 355 is a further bioaerosol entry listed
            ' well above.
            Case 77 'Bioaerosol Reports Composed Blank Comments
                parmValue = GetWindowInstructionValue_Case77(SourceWindow, AssemblyID, InstructionID)
            Case 78 'Bioaerosol Reports Composed Blank Project Data
                parmValue = GetWindowInstructionValue_Case78(SourceWindow, AssemblyID, InstructionID)
            Case 79 'Bioaerosol Reports Composed Blank Result Data
                parmValue = GetWindowInstructionValue_Case79(SourceWindow, AssemblyID, InstructionID)
            Case 80 'Bioaerosol Reports Limited Use Doc Title First Sentence
                parmValue = GetWindowInstructionValue_Case80(SourceWindow, AssemblyID, InstructionID)
            Case 81 'Bioaerosol Reports Concluding Statement Text
                parmValue = GetWindowInstructionValue_Case81(SourceWindow, AssemblyID, InstructionID)
            Case 82 'Bioaerosol Reports Concluding Statement Text Limited Use Doc
                parmValue = GetWindowInstructionValue_Case82(SourceWindow, AssemblyID, InstructionID)
            Case 83 'Bioaerosol Reports Laboratory Liaison
                parmValue = GetWindowInstructionValue_Case83(SourceWindow, AssemblyID, InstructionID)
            Case 84 'Bioaerosol Reports Laboratory Liaison Limited Use Doc
                parmValue = GetWindowInstructionValue_Case84(SourceWindow, AssemblyID, InstructionID)
            Case 63 'Microorganism Reports Composed Comments
                parmValue = GetWindowInstructionValue_Case63(SourceWindow, AssemblyID, InstructionID)
            Case 64 'Microorganism Reports Laboratory Liaison
                parmValue = GetWindowInstructionValue_Case64(SourceWindow, AssemblyID, InstructionID)
            Case 65 'Microorganism Reports Limited Use Doc Title
                parmValue = GetWindowInstructionValue_Case65(SourceWindow, AssemblyID, InstructionID)
            Case 66 'Microorganism Reports Limited Use Doc
                parmValue = GetWindowInstructionValue_Case66(SourceWindow, AssemblyID, InstructionID)
            ' 67 and 68 repeat the labels of 65 and 66 but call their own helpers. Microorganism
            ' parts continue at 1019, 1020, 1021 and 1024.
            Case 67 'Microorganism Reports Limited Use Doc Title
                parmValue = GetWindowInstructionValue_Case67(SourceWindow, AssemblyID, InstructionID)
            Case 68 'Microorganism Reports Limited Use Doc
                parmValue = GetWindowInstructionValue_Case68(SourceWindow, AssemblyID, InstructionID)
            ' Silica report parts run from 91 to 107, and formaldehyde carbonyls take 108 to 112
            ' directly after. The silica Cases are listed out of order: 91 and 98 to 107 come
            ' first, 92 to 97 further down.
            Case 91 'Silica Reports Calculations
                parmValue = GetWindowInstructionValue_Case91(SourceWindow, AssemblyID, InstructionID)
            Case 98 'Silica Reports Qc Data
                parmValue = GetWindowInstructionValue_Case98(SourceWindow, AssemblyID, InstructionID)
            Case 99 'Silica Reports Sample Appearance
                parmValue = GetWindowInstructionValue_Case99(SourceWindow, AssemblyID, InstructionID)
            Case 100 'Silica Reports Sample Preparation
                parmValue = GetWindowInstructionValue_Case100(SourceWindow, AssemblyID, InstructionID)
            Case 101
                parmValue = GetWindowInstructionValue_Case101(SourceWindow, AssemblyID, InstructionID)
            Case 102 'Silica Reports Compound Identification
                parmValue = GetWindowInstructionValue_Case102(SourceWindow, AssemblyID, InstructionID)
            Case 103 'Silica Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case103(SourceWindow, AssemblyID, InstructionID)
            Case 104 'Silica Reports Non Standard Error
                parmValue = GetWindowInstructionValue_Case104(SourceWindow, AssemblyID, InstructionID)
            Case 105 'Silica Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case105(SourceWindow, AssemblyID, InstructionID)
            Case 106 'Silica Reports Results Data
                parmValue = GetWindowInstructionValue_Case106(SourceWindow, AssemblyID, InstructionID)
            Case 107 'Silica Reports Minimum Mass
                parmValue = GetWindowInstructionValue_Case107(SourceWindow, AssemblyID, InstructionID)
            Case 108 'Formaldehyde Carbonyls Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case108(SourceWindow, AssemblyID, InstructionID)
            Case 109 'Formaldehyde Carbonyls Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case109(SourceWindow, AssemblyID, InstructionID)
            Case 110 'Formaldehyde Carbonyls Reports Results Data
                parmValue = GetWindowInstructionValue_Case110(SourceWindow, AssemblyID, InstructionID)
            Case 111 'Formaldehyde Carbonyls Reports Sample Preparation
                parmValue = GetWindowInstructionValue_Case111(SourceWindow, AssemblyID, InstructionID)
            Case 112 'Formaldehyde Carbonyls Reports Blank Correction
                parmValue = GetWindowInstructionValue_Case112(SourceWindow, AssemblyID, InstructionID)
            Case 92 'Silica Reports Expanded Uncertainty
                parmValue = GetWindowInstructionValue_Case92(SourceWindow, AssemblyID, InstructionID)
            Case 93 'Silica Reports Additional Information
                parmValue = GetWindowInstructionValue_Case93(SourceWindow, AssemblyID, InstructionID)
            Case 94 'Silica Reports System Control Audit
                parmValue = GetWindowInstructionValue_Case94(SourceWindow, AssemblyID, InstructionID)
            Case 95 'Silica Reports Conforms Question
                parmValue = GetWindowInstructionValue_Case95(SourceWindow, AssemblyID, InstructionID)
            Case 96 'Silica Reports System Control Audit Sentence
                parmValue = GetWindowInstructionValue_Case96(SourceWindow, AssemblyID, InstructionID)
            Case 97 'Annual System Audit
                parmValue = GetWindowInstructionValue_Case97(SourceWindow, AssemblyID, InstructionID)
            ' Headspace VOC parts use 113 to 135. The limited use document sentences are the
            ' consecutive run 128 to 133, first to sixth. 121 to 123, 134 and 135 carry no label,
            ' and what they print is set only by their helpers.
            Case 114 'Headspace VOC Analysis Reports Header Start
                parmValue = GetWindowInstructionValue_Case114(SourceWindow, AssemblyID, InstructionID)
            Case 121
                parmValue = GetWindowInstructionValue_Case121(SourceWindow, AssemblyID, InstructionID)
            Case 122
                parmValue = GetWindowInstructionValue_Case122(SourceWindow, AssemblyID, InstructionID)
            Case 123
                parmValue = GetWindowInstructionValue_Case123(SourceWindow, AssemblyID, InstructionID)
            Case 124 'Headspace VOC Analysis Reports Lod Loq Vo Cs
                parmValue = GetWindowInstructionValue_Case124(SourceWindow, AssemblyID, InstructionID)
            Case 125 'Headspace VOC Analysis Reports Addition Data
                parmValue = GetWindowInstructionValue_Case125(SourceWindow, AssemblyID, InstructionID)
            Case 126 'Headspace VOC Analysis Reports Limited Use Doc
                parmValue = GetWindowInstructionValue_Case126(SourceWindow, AssemblyID, InstructionID)
            Case 127 'Headspace VOC Analysis Reports Limited Use Doc Title
                parmValue = GetWindowInstructionValue_Case127(SourceWindow, AssemblyID, InstructionID)
            Case 128 'Headspace VOC Analysis Reports Limited Use Doc First Sentence
                parmValue = GetWindowInstructionValue_Case128(SourceWindow, AssemblyID, InstructionID)
            Case 129 'Headspace VOC Analysis Reports Limited Use Doc Second Sentence
                parmValue = GetWindowInstructionValue_Case129(SourceWindow, AssemblyID, InstructionID)
            Case 130 'Headspace VOC Analysis Reports Limited Use Doc Third Sentence
                parmValue = GetWindowInstructionValue_Case130(SourceWindow, AssemblyID, InstructionID)
            Case 131 'Headspace VOC Analysis Reports Limited Use Doc Fourth Sentence
                parmValue = GetWindowInstructionValue_Case131(SourceWindow, AssemblyID, InstructionID)
            Case 132 'Headspace VOC Analysis Reports Limited Use Doc Fifth Sentence
                parmValue = GetWindowInstructionValue_Case132(SourceWindow, AssemblyID, InstructionID)
            Case 133 'Headspace VOC Analysis Reports Limited Use Doc Sixth Sentence
                parmValue = GetWindowInstructionValue_Case133(SourceWindow, AssemblyID, InstructionID)
            Case 134
                parmValue = GetWindowInstructionValue_Case134(SourceWindow, AssemblyID, InstructionID)
            Case 135
                parmValue = GetWindowInstructionValue_Case135(SourceWindow, AssemblyID, InstructionID)
            Case 682 'Sample Preparation Reports - Air Nested Assembly
                parmValue = GetWindowInstructionValue_Case682(SourceWindow, AssemblyID, InstructionID)
            Case 683 'Sample Preparation Reports - Water/Wipe/Bulk Media Nested Assembly
                parmValue = GetWindowInstructionValue_Case683(SourceWindow, AssemblyID, InstructionID)
            Case 684 'Detection Tag Options
                parmValue = GetWindowInstructionValue_Case684(SourceWindow, AssemblyID, InstructionID)
            Case 685 'Detection Tag Options Date Changed
                parmValue = GetWindowInstructionValue_Case685(SourceWindow, AssemblyID, InstructionID)
            Case 115 'Headspace VOC Analysis Reports Reported Constituents
                parmValue = GetWindowInstructionValue_Case115(SourceWindow, AssemblyID, InstructionID)
            Case 116 'Headspace VOC Analysis Reports Results Data
                parmValue = GetWindowInstructionValue_Case116(SourceWindow, AssemblyID, InstructionID)
            Case 117 'Headspace VOC Analysis Reports Results Data Sums
                parmValue = GetWindowInstructionValue_Case117(SourceWindow, AssemblyID, InstructionID)
            Case 118 'Headspace VOC Analysis Reports Reconciled Data
                parmValue = GetWindowInstructionValue_Case118(SourceWindow, AssemblyID, InstructionID)
            Case 119 'Headspace VOC Analysis Reports Reconciled Data Sums
                parmValue = GetWindowInstructionValue_Case119(SourceWindow, AssemblyID, InstructionID)
            Case 120 'Headspace VOC Analysis Reports Sample Preparation
                parmValue = GetWindowInstructionValue_Case120(SourceWindow, AssemblyID, InstructionID)
            ' Pesticide PCB parts use 136 to 147 and 158 to 161, while semivolatiles take 148 to
            ' 157 in between. Check the family in the label before assuming a neighbouring number
            ' belongs to the same report.
            Case 136 'Pesticide PCB Reports Concluding Paragraph
                parmValue = GetWindowInstructionValue_Case136(SourceWindow, AssemblyID, InstructionID)
            Case 143 'Pesticide PCB Reports Results Data
                parmValue = GetWindowInstructionValue_Case143(SourceWindow, AssemblyID, InstructionID)
            Case 145 'Pesticide PCB Reports System Control Audit
                parmValue = GetWindowInstructionValue_Case145(SourceWindow, AssemblyID, InstructionID)
            Case 144 'Pesticide PCB Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case144(SourceWindow, AssemblyID, InstructionID)
            Case 146 'Pesticide PCB Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case146(SourceWindow, AssemblyID, InstructionID)
            Case 147 'Pesticide PCB Reports Low Concentration Check
                parmValue = GetWindowInstructionValue_Case147(SourceWindow, AssemblyID, InstructionID)
            Case 148 'Semivolatiles Reports Concluding Paragraph
                parmValue = GetWindowInstructionValue_Case148(SourceWindow, AssemblyID, InstructionID)
            Case 149 'Semivolatiles Reports Noncontinuous Detail
                parmValue = GetWindowInstructionValue_Case149(SourceWindow, AssemblyID, InstructionID)
            Case 150 'Semivolatiles Reports Results Data
                parmValue = GetWindowInstructionValue_Case150(SourceWindow, AssemblyID, InstructionID)
            Case 151 'Semivolatiles Reports System Control Audit
                parmValue = GetWindowInstructionValue_Case151(SourceWindow, AssemblyID, InstructionID)
            Case 152 'Semivolatiles Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case152(SourceWindow, AssemblyID, InstructionID)
            Case 153 'Semivolatiles Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case153(SourceWindow, AssemblyID, InstructionID)
            Case 154 'Semivolatiles Reports Low Concentration Check
                parmValue = GetWindowInstructionValue_Case154(SourceWindow, AssemblyID, InstructionID)
            Case 155 'Semivolatiles Reports Non Standard Custom Method Table
                parmValue = GetWindowInstructionValue_Case155(SourceWindow, AssemblyID, InstructionID)
            Case 156 'Semivolatiles Reports Nitro PAHs
                parmValue = GetWindowInstructionValue_Case156(SourceWindow, AssemblyID, InstructionID)
            Case 157 'Semivolatiles Reports Field Blank
                parmValue = GetWindowInstructionValue_Case157(SourceWindow, AssemblyID, InstructionID)
            Case 159 'Pesticide PCB Reports Labels and Chemical Data
                parmValue = GetWindowInstructionValue_Case159(SourceWindow, AssemblyID, InstructionID)
            Case 160 'Pesticide PCB Reports Labels and Chemical Data Entry
                parmValue = GetWindowInstructionValue_Case160(SourceWindow, AssemblyID, InstructionID)
            Case 158 'Pesticide PCB Reports Expanded Uncertainty
                parmValue = GetWindowInstructionValue_Case158(SourceWindow, AssemblyID, InstructionID)
            Case 161 'Pesticide PCB Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case161(SourceWindow, AssemblyID, InstructionID)
            Case 137 'Pesticide PCB Reports Packed Column Method
                parmValue = GetWindowInstructionValue_Case137(SourceWindow, AssemblyID, InstructionID)
            Case 138 'Pesticide PCB Reports Results Data Including Multi Metabolite Rows
                parmValue = GetWindowInstructionValue_Case138(SourceWindow, AssemblyID, InstructionID)
            Case 139 'Pesticide PCB Reports Non Qc Elements Header
                parmValue = GetWindowInstructionValue_Case139(SourceWindow, AssemblyID, InstructionID)
            Case 140 'Pesticide PCB Reports Results Data Calculations
                parmValue = GetWindowInstructionValue_Case140(SourceWindow, AssemblyID, InstructionID)
            Case 141 'Pesticide PCB Reports Results Data Reconciled Sums
                parmValue = GetWindowInstructionValue_Case141(SourceWindow, AssemblyID, InstructionID)
            Case 142 'Pesticide PCB Reports Results Data Sums
                parmValue = GetWindowInstructionValue_Case142(SourceWindow, AssemblyID, InstructionID)
            ' Nucleic acid parts fill 162 to 185 with no gaps. 1013, 1016, 1022 and 1023 add more
            ' further down.
            Case 162 'Nucleic Acids Reports Reported Constituents
                parmValue = GetWindowInstructionValue_Case162(SourceWindow, AssemblyID, InstructionID)
            Case 169 'Nucleic Acids Reports Concluding Paragraph
                parmValue = GetWindowInstructionValue_Case169(SourceWindow, AssemblyID, InstructionID)
            Case 171 'Nucleic Acids Reports Reconciled Data
                parmValue = GetWindowInstructionValue_Case171(SourceWindow, AssemblyID, InstructionID)
            Case 170 'Nucleic Acids Reports Results Data
                parmValue = GetWindowInstructionValue_Case170(SourceWindow, AssemblyID, InstructionID)
            Case 172 'Nucleic Acids Reports System Control Audit
                parmValue = GetWindowInstructionValue_Case172(SourceWindow, AssemblyID, InstructionID)
            Case 173 'Nucleic Acids Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case173(SourceWindow, AssemblyID, InstructionID)
            Case 174 'Nucleic Acids Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case174(SourceWindow, AssemblyID, InstructionID)
            Case 175 'Nucleic Acids Reports Results Data Calc
                parmValue = GetWindowInstructionValue_Case175(SourceWindow, AssemblyID, InstructionID)
            Case 176 'Nucleic Acids Reports Additional Information
                parmValue = GetWindowInstructionValue_Case176(SourceWindow, AssemblyID, InstructionID)
            Case 177 'Nucleic Acids Reports Non Standard Error
                parmValue = GetWindowInstructionValue_Case177(SourceWindow, AssemblyID, InstructionID)
            Case 178 'Nucleic Acids Reports Sample Preparation
                parmValue = GetWindowInstructionValue_Case178(SourceWindow, AssemblyID, InstructionID)
            Case 179 'Nucleic Acids Reports Results Data Sums
                parmValue = GetWindowInstructionValue_Case179(SourceWindow, AssemblyID, InstructionID)
            Case 180 'Nucleic Acids Reports Additional Information Ayh
                parmValue = GetWindowInstructionValue_Case180(SourceWindow, AssemblyID, InstructionID)
            Case 181 'Nucleic Acids Reports Copy Results
                parmValue = GetWindowInstructionValue_Case181(SourceWindow, AssemblyID, InstructionID)
            ' Flammability parts 269 to 271 are interleaved with nucleic acid lines. Their place
            ' in the list has no effect on matching.
            Case 269 'Flammability Reports Results Data
                parmValue = GetWindowInstructionValue_Case269(SourceWindow, AssemblyID, InstructionID)
            Case 270 'Flammability Reports Flash Points
                parmValue = GetWindowInstructionValue_Case270(SourceWindow, AssemblyID, InstructionID)
            Case 182 'Nucleic Acids Reports Microarray Composed Blank Detection Tags
                parmValue = GetWindowInstructionValue_Case182(SourceWindow, AssemblyID, InstructionID)
            Case 183 'Nucleic Acids Reports Microarray Results Data
                parmValue = GetWindowInstructionValue_Case183(SourceWindow, AssemblyID, InstructionID)
            Case 271 'Flammability Reports Additional Information
                parmValue = GetWindowInstructionValue_Case271(SourceWindow, AssemblyID, InstructionID)
            Case 184 'Nucleic Acids Reports Microarray System Control Audit
                parmValue = GetWindowInstructionValue_Case184(SourceWindow, AssemblyID, InstructionID)
            Case 163 'Nucleic Acids Reports Related Constituents
                parmValue = GetWindowInstructionValue_Case163(SourceWindow, AssemblyID, InstructionID)
            Case 164 'Nucleic Acids Reports Data Dependents
                parmValue = GetWindowInstructionValue_Case164(SourceWindow, AssemblyID, InstructionID)
            Case 165 'Nucleic Acids Reports Sum Dependents
                parmValue = GetWindowInstructionValue_Case165(SourceWindow, AssemblyID, InstructionID)
            Case 166 'Nucleic Acids Reports Reconciled Dependents
                parmValue = GetWindowInstructionValue_Case166(SourceWindow, AssemblyID, InstructionID)
            Case 167 'Nucleic Acids Reports Reconciled Sum Dependents
                parmValue = GetWindowInstructionValue_Case167(SourceWindow, AssemblyID, InstructionID)
            Case 168 'Nucleic Acids Reports Expanded Dependents
                parmValue = GetWindowInstructionValue_Case168(SourceWindow, AssemblyID, InstructionID)
            Case 185 'Nucleic Acids Reports Sample Preparation Information
                parmValue = GetWindowInstructionValue_Case185(SourceWindow, AssemblyID, InstructionID)
            ' Custom analysis parts use 272 to 296 except 277 and 286, which have no Case and
            ' return empty text. 299 and 301 add more, and most numbers from 1004 to 1015 carry
            ' later custom analysis sections.
            Case 278 'Custom Analysis Reports Results Data
                parmValue = GetWindowInstructionValue_Case278(SourceWindow, AssemblyID, InstructionID)
            Case 279 'Custom Analysis Reports Results Data Noncontinuous Metal Equivalent Sample Mass
                parmValue = GetWindowInstructionValue_Case279(SourceWindow, AssemblyID, InstructionID)
            Case 280 'Custom Analysis Reports Results Data Noncontinuous Sum Metal
                parmValue = GetWindowInstructionValue_Case280(SourceWindow, AssemblyID, InstructionID)
            Case 281 'Custom Analysis Reports Results Data Noncontinuous
                parmValue = GetWindowInstructionValue_Case281(SourceWindow, AssemblyID, InstructionID)
            Case 282 'Custom Analysis Reports Results Data Continuous Metal Equivalent Sample Mass
                parmValue = GetWindowInstructionValue_Case282(SourceWindow, AssemblyID, InstructionID)
            Case 283 'Custom Analysis Reports Results Data Continuous Sum Metal
                parmValue = GetWindowInstructionValue_Case283(SourceWindow, AssemblyID, InstructionID)
            Case 284 'Custom Analysis Reports Results Data Continuous
                parmValue = GetWindowInstructionValue_Case284(SourceWindow, AssemblyID, InstructionID)
            Case 285 'Custom Analysis Reports Results Data Aggregate Fibers
                parmValue = GetWindowInstructionValue_Case285(SourceWindow, AssemblyID, InstructionID)
            ' 287, 290 and 293 share one label, 288, 291 and 294 another, and 289, 292, 295 and
            ' 301 a third. Every number calls its own helper, so a change to one leaves the rest
            ' as they were.
            Case 301 'Custom Analysis Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case301(SourceWindow, AssemblyID, InstructionID)
            Case 287 'Custom Analysis Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case287(SourceWindow, AssemblyID, InstructionID)
            Case 288 'Custom Analysis Reports Report Data
                parmValue = GetWindowInstructionValue_Case288(SourceWindow, AssemblyID, InstructionID)
            Case 289 'Custom Analysis Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case289(SourceWindow, AssemblyID, InstructionID)
            Case 290 'Custom Analysis Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case290(SourceWindow, AssemblyID, InstructionID)
            Case 291 'Custom Analysis Reports Report Data
                parmValue = GetWindowInstructionValue_Case291(SourceWindow, AssemblyID, InstructionID)
            Case 292 'Custom Analysis Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case292(SourceWindow, AssemblyID, InstructionID)
            Case 293 'Custom Analysis Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case293(SourceWindow, AssemblyID, InstructionID)
            Case 294 'Custom Analysis Reports Report Data
                parmValue = GetWindowInstructionValue_Case294(SourceWindow, AssemblyID, InstructionID)
            Case 295 'Custom Analysis Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case295(SourceWindow, AssemblyID, InstructionID)
            Case 296 'Custom Analysis Reports Data
                parmValue = GetWindowInstructionValue_Case296(SourceWindow, AssemblyID, InstructionID)
            Case 272 'Custom Analysis Reports Composed Blank Organic Standard
                parmValue = GetWindowInstructionValue_Case272(SourceWindow, AssemblyID, InstructionID)
            Case 273 'Custom Analysis Reports Non Standard Qc Organic Standard
                parmValue = GetWindowInstructionValue_Case273(SourceWindow, AssemblyID, InstructionID)
            Case 274 'Custom Analysis Reports Report Data Organic
                parmValue = GetWindowInstructionValue_Case274(SourceWindow, AssemblyID, InstructionID)
            Case 275 'Custom Analysis Reports Non Standard Qc Unit Conversion
                parmValue = GetWindowInstructionValue_Case275(SourceWindow, AssemblyID, InstructionID)
            Case 276 'Custom Analysis Reports Report Data Unit Conversion
                parmValue = GetWindowInstructionValue_Case276(SourceWindow, AssemblyID, InstructionID)
            Case 303 'Dust Samples Reports Results Data
                parmValue = GetWindowInstructionValue_Case303(SourceWindow, AssemblyID, InstructionID)
            Case 299 'Custom Analysis Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case299(SourceWindow, AssemblyID, InstructionID)
            ' Fibers parts take 300 and 304 to 327, and 790 to 793 add more. 302 and 303, in
            ' between, belong to other reports.
            Case 309 'Fibers Reports Concluding Paragraph
                parmValue = GetWindowInstructionValue_Case309(SourceWindow, AssemblyID, InstructionID)
            Case 310 'Fibers Reports Sample Appearance Only
                parmValue = GetWindowInstructionValue_Case310(SourceWindow, AssemblyID, InstructionID)
            Case 311 'Fibers Reports Sample Preparation Only
                parmValue = GetWindowInstructionValue_Case311(SourceWindow, AssemblyID, InstructionID)
            Case 312 'Fibers Reports Sample Appearance And Preparation
                parmValue = GetWindowInstructionValue_Case312(SourceWindow, AssemblyID, InstructionID)
            Case 313 'Fibers Reports Additional Information
                parmValue = GetWindowInstructionValue_Case313(SourceWindow, AssemblyID, InstructionID)
            Case 314 'Fibers Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case314(SourceWindow, AssemblyID, InstructionID)
            Case 315 'Fibers Reports Non Standard Qc Groups
                parmValue = GetWindowInstructionValue_Case315(SourceWindow, AssemblyID, InstructionID)
            ' Same label as 313, but a different helper. The two are edited separately.
            Case 316 'Fibers Reports Additional Information
                parmValue = GetWindowInstructionValue_Case316(SourceWindow, AssemblyID, InstructionID)
            Case 317 'Fibers Reports Non Standard Error
                parmValue = GetWindowInstructionValue_Case317(SourceWindow, AssemblyID, InstructionID)
            Case 318 'Fibers Reports Results Data Class
                parmValue = GetWindowInstructionValue_Case318(SourceWindow, AssemblyID, InstructionID)
            Case 319 'Fibers Reports Results Data Class Sums
                parmValue = GetWindowInstructionValue_Case319(SourceWindow, AssemblyID, InstructionID)
            Case 320 'Fibers Reports Composed Dependency
                parmValue = GetWindowInstructionValue_Case320(SourceWindow, AssemblyID, InstructionID)
            Case 321 'Fibers Reports Composed Dependency Sums
                parmValue = GetWindowInstructionValue_Case321(SourceWindow, AssemblyID, InstructionID)
            Case 322 'Fibers Reports Asbestos Diameter Fibril Data
                parmValue = GetWindowInstructionValue_Case322(SourceWindow, AssemblyID, InstructionID)
            Case 323 'Fibers Reports Asbestos Volumetric Air Level Data
                parmValue = GetWindowInstructionValue_Case323(SourceWindow, AssemblyID, InstructionID)
            Case 324 'Fibers Reports Computation Flow Warnings
                parmValue = GetWindowInstructionValue_Case324(SourceWindow, AssemblyID, InstructionID)
            Case 325 'Fibers Reports Calculation
                parmValue = GetWindowInstructionValue_Case325(SourceWindow, AssemblyID, InstructionID)
            Case 326 'Fibers Reports Limited Use Doc
                parmValue = GetWindowInstructionValue_Case326(SourceWindow, AssemblyID, InstructionID)
            Case 327 'Fibers Reports Limited Use Doc Title
                parmValue = GetWindowInstructionValue_Case327(SourceWindow, AssemblyID, InstructionID)
            Case 300 'Fibers Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case300(SourceWindow, AssemblyID, InstructionID)
            Case 304 'Fibers Reports Data Qualifiers
                parmValue = GetWindowInstructionValue_Case304(SourceWindow, AssemblyID, InstructionID)
            Case 305 'Fibers Reports Ammended Results Data
                parmValue = GetWindowInstructionValue_Case305(SourceWindow, AssemblyID, InstructionID)
            Case 306 'Fibers Reports Ammended Results Data FTE PAHE
                parmValue = GetWindowInstructionValue_Case306(SourceWindow, AssemblyID, InstructionID)
            Case 307 'Fibers Reports Logbook
                parmValue = GetWindowInstructionValue_Case307(SourceWindow, AssemblyID, InstructionID)
            Case 308 'Fibers Reports Summary
                parmValue = GetWindowInstructionValue_Case308(SourceWindow, AssemblyID, InstructionID)
            ' Coliform E Coli parts take 328 to 354 except 344, which has no Case and returns
            ' empty text. 335 carries no label.
            Case 328 'Coliform E Coli Reports Up To Sample
                parmValue = GetWindowInstructionValue_Case328(SourceWindow, AssemblyID, InstructionID)
            Case 335
                parmValue = GetWindowInstructionValue_Case335(SourceWindow, AssemblyID, InstructionID)
            Case 336 'Coliform E Coli Reports Column Definitions
                parmValue = GetWindowInstructionValue_Case336(SourceWindow, AssemblyID, InstructionID)
            Case 337 'Coliform E Coli Reports System Control Audit
                parmValue = GetWindowInstructionValue_Case337(SourceWindow, AssemblyID, InstructionID)
            Case 338 'Coliform E Coli Reports Results Data Sample Preparation Title
                parmValue = GetWindowInstructionValue_Case338(SourceWindow, AssemblyID, InstructionID)
            Case 339 'Coliform E Coli Reports Final Results Title
                parmValue = GetWindowInstructionValue_Case339(SourceWindow, AssemblyID, InstructionID)
            Case 340 'Coliform E Coli Reports Results Data Sample Preparation
                parmValue = GetWindowInstructionValue_Case340(SourceWindow, AssemblyID, InstructionID)
            Case 341 'Coliform E Coli Reports Final Results
                parmValue = GetWindowInstructionValue_Case341(SourceWindow, AssemblyID, InstructionID)
            Case 342 'Coliform E Coli Reports Non Standard Qc Titer Title
                parmValue = GetWindowInstructionValue_Case342(SourceWindow, AssemblyID, InstructionID)
            Case 343 'Coliform E Coli Reports Non Standard Qc Titer
                parmValue = GetWindowInstructionValue_Case343(SourceWindow, AssemblyID, InstructionID)
            Case 345 'Coliform E Coli Reports Blank Organization
                parmValue = GetWindowInstructionValue_Case345(SourceWindow, AssemblyID, InstructionID)
            Case 346 'Coliform E Coli Reports Non Standard Qc E Coli
                parmValue = GetWindowInstructionValue_Case346(SourceWindow, AssemblyID, InstructionID)
            Case 347 'Coliform E Coli Reports Final Results E Coli
                parmValue = GetWindowInstructionValue_Case347(SourceWindow, AssemblyID, InstructionID)
            Case 348 'Coliform E Coli Reports Method Blank E Coli
                parmValue = GetWindowInstructionValue_Case348(SourceWindow, AssemblyID, InstructionID)
            Case 349 'Coliform E Coli Reports Non Standard Qc Replicate Analysis
                parmValue = GetWindowInstructionValue_Case349(SourceWindow, AssemblyID, InstructionID)
            Case 350 'Coliform E Coli Reports Results Data Replicate Analysis
                parmValue = GetWindowInstructionValue_Case350(SourceWindow, AssemblyID, InstructionID)
            Case 351 'Coliform E Coli Reports Sample Preparation Replicate Analysis
                parmValue = GetWindowInstructionValue_Case351(SourceWindow, AssemblyID, InstructionID)
            Case 352 'Coliform E Coli Reports Results Data Field Blank
                parmValue = GetWindowInstructionValue_Case352(SourceWindow, AssemblyID, InstructionID)
            Case 353 'Coliform E Coli Reports Final Results Total Coliform
                parmValue = GetWindowInstructionValue_Case353(SourceWindow, AssemblyID, InstructionID)
            Case 354 'Coliform E Coli Reports Calculated Coliform E Coli Results
                parmValue = GetWindowInstructionValue_Case354(SourceWindow, AssemblyID, InstructionID)
            Case 329 'Coliform E Coli Reports Non Standard Qc
                parmValue = GetWindowInstructionValue_Case329(SourceWindow, AssemblyID, InstructionID)
            Case 330 'Coliform E Coli Reports Column Definitions Title
                parmValue = GetWindowInstructionValue_Case330(SourceWindow, AssemblyID, InstructionID)
            Case 331 'Coliform E Coli Reports Non Standard Qc Title
                parmValue = GetWindowInstructionValue_Case331(SourceWindow, AssemblyID, InstructionID)
            Case 332 'Coliform E Coli Reports Final Results A
                parmValue = GetWindowInstructionValue_Case332(SourceWindow, AssemblyID, InstructionID)
            Case 333 'Coliform E Coli Reports Cfu Estimation Summary
                parmValue = GetWindowInstructionValue_Case333(SourceWindow, AssemblyID, InstructionID)
            Case 334 'Coliform E Coli Reports Estimation Summary Title
                parmValue = GetWindowInstructionValue_Case334(SourceWindow, AssemblyID, InstructionID)
            Case 805 'Asbestos Reports Composed Cf Data
                parmValue = GetWindowInstructionValue_Case805(SourceWindow, AssemblyID, InstructionID)
            Case 552 'ACGIH Sample Volume Max (L)
                parmValue = GetWindowInstructionValue_Case552(SourceWindow, AssemblyID, InstructionID)
            ' Same label as 177, but a separate helper. Changing one does not change the other.
            Case 1013 'Nucleic Acids Reports Non Standard Error
                parmValue = GetWindowInstructionValue_Case1013(SourceWindow, AssemblyID, InstructionID)
            Case 1027 'Particle Size Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case1027(SourceWindow, AssemblyID, InstructionID)
            Case 1034 'Bulk Reports Expanded Uncertainty Results PLM
                parmValue = GetWindowInstructionValue_Case1034(SourceWindow, AssemblyID, InstructionID)
            Case 1006 'Custom Analysis Reports Expanded Uncertainty Results Section
                parmValue = GetWindowInstructionValue_Case1006(SourceWindow, AssemblyID, InstructionID)
            Case 1009 'Custom Analysis Reports Standard Results Section Non Continuous
                parmValue = GetWindowInstructionValue_Case1009(SourceWindow, AssemblyID, InstructionID)
            Case 1012 'Custom Analysis Reports Standard Results Section
                parmValue = GetWindowInstructionValue_Case1012(SourceWindow, AssemblyID, InstructionID)
            Case 1033 'Bulk Reports Expanded Uncertainty Results TEM
                parmValue = GetWindowInstructionValue_Case1033(SourceWindow, AssemblyID, InstructionID)
            Case 1016 'Nucleic Acids Reports Additional Information Biological Assay
                parmValue = GetWindowInstructionValue_Case1016(SourceWindow, AssemblyID, InstructionID)
            Case 1020 'Microorganism Reports Additional Information
                parmValue = GetWindowInstructionValue_Case1020(SourceWindow, AssemblyID, InstructionID)
            Case 1023 'Nucleic Acids Reports Additional Information Microarray
                parmValue = GetWindowInstructionValue_Case1023(SourceWindow, AssemblyID, InstructionID)
            Case 1004 'Custom Analysis Reports Expanded Uncertainty Results Group
                parmValue = GetWindowInstructionValue_Case1004(SourceWindow, AssemblyID, InstructionID)
            Case 1011 'Custom Analysis Reports Column Definitions
                parmValue = GetWindowInstructionValue_Case1011(SourceWindow, AssemblyID, InstructionID)
            Case 1010 'Custom Analysis Reports Composed Results Data
                parmValue = GetWindowInstructionValue_Case1010(SourceWindow, AssemblyID, InstructionID)
            Case 1030
                parmValue = GetWindowInstructionValue_Case1030(SourceWindow, AssemblyID, InstructionID)
            Case 1014 'Custom Analysis Reports Composed Standard Results Section
                parmValue = GetWindowInstructionValue_Case1014(SourceWindow, AssemblyID, InstructionID)
            Case 1025 'Particle Size Reports Additional Information
                parmValue = GetWindowInstructionValue_Case1025(SourceWindow, AssemblyID, InstructionID)
            Case 1007 'Custom Analysis Reports Additional Information
                parmValue = GetWindowInstructionValue_Case1007(SourceWindow, AssemblyID, InstructionID)
            Case 1032 'Bulk Reports Expanded Uncertainty Results
                parmValue = GetWindowInstructionValue_Case1032(SourceWindow, AssemblyID, InstructionID)
            Case 1019 'Microorganism Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case1019(SourceWindow, AssemblyID, InstructionID)
            Case 1017 'Pesticide PCB Reports Expanded Uncertainty Results Methods
                parmValue = GetWindowInstructionValue_Case1017(SourceWindow, AssemblyID, InstructionID)
            Case 1018 'Pesticide PCB Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case1018(SourceWindow, AssemblyID, InstructionID)
            Case 1015 'Custom Analysis Reports Composed Dependency
                parmValue = GetWindowInstructionValue_Case1015(SourceWindow, AssemblyID, InstructionID)
            Case 1026 'Bulk Reports Composed Results Data
                parmValue = GetWindowInstructionValue_Case1026(SourceWindow, AssemblyID, InstructionID)
            Case 1008 'Custom Analysis Reports Composed Report Data
                parmValue = GetWindowInstructionValue_Case1008(SourceWindow, AssemblyID, InstructionID)
            Case 1022 'Nucleic Acids Reports Expanded Uncertainty Results Data
                parmValue = GetWindowInstructionValue_Case1022(SourceWindow, AssemblyID, InstructionID)
            Case 1031
                parmValue = GetWindowInstructionValue_Case1031(SourceWindow, AssemblyID, InstructionID)
            Case 1029 'Bulk Reports Expanded Uncertainty Results Section
                parmValue = GetWindowInstructionValue_Case1029(SourceWindow, AssemblyID, InstructionID)
            Case 1028 'Bulk Reports Particulate Make Up Section
                parmValue = GetWindowInstructionValue_Case1028(SourceWindow, AssemblyID, InstructionID)
            Case 1024 'Microorganism Reports Composed Blank
                parmValue = GetWindowInstructionValue_Case1024(SourceWindow, AssemblyID, InstructionID)
            Case 1005 'Custom Analysis Reports Non Standard Error
                parmValue = GetWindowInstructionValue_Case1005(SourceWindow, AssemblyID, InstructionID)
            Case 1021 'Microorganism Reports Composed Sent By
                parmValue = GetWindowInstructionValue_Case1021(SourceWindow, AssemblyID, InstructionID)
            Case 215 'Client Selects Comments
                parmValue = GetWindowInstructionValue_Case215(SourceWindow, AssemblyID, InstructionID)
            Case 1085 'Work Email
                parmValue = GetWindowInstructionValue_Case1085(SourceWindow, AssemblyID, InstructionID)
            Case 246 'Aggregate Aspect Ratio
                parmValue = GetWindowInstructionValue_Case246(SourceWindow, AssemblyID, InstructionID)
            Case 247 'Sample Material Components
                parmValue = GetWindowInstructionValue_Case247(SourceWindow, AssemblyID, InstructionID)
            Case 579 'Contaminant 5 Affected
                parmValue = GetWindowInstructionValue_Case579(SourceWindow, AssemblyID, InstructionID)
            Case 1043 'Requested Analyses' Methods
                parmValue = GetWindowInstructionValue_Case1043(SourceWindow, AssemblyID, InstructionID)
            Case 542 'Total Structures Counted
                parmValue = GetWindowInstructionValue_Case542(SourceWindow, AssemblyID, InstructionID)
            Case 977 'Field Blank's Flag
                parmValue = GetWindowInstructionValue_Case977(SourceWindow, AssemblyID, InstructionID)
            ' 'Sampling Media Type' is also the label of 551. Each number has its own helper.
            Case 43 'Sampling Media Type
                parmValue = GetWindowInstructionValue_Case43(SourceWindow, AssemblyID, InstructionID)
            Case 1003 'Particulate Sample Type 3
                parmValue = GetWindowInstructionValue_Case1003(SourceWindow, AssemblyID, InstructionID)
            Case 618 'Pcm Preparation - Toner/Carbon Dust
                parmValue = GetWindowInstructionValue_Case618(SourceWindow, AssemblyID, InstructionID)
            Case 217 'Client Selects Attachment
                parmValue = GetWindowInstructionValue_Case217(SourceWindow, AssemblyID, InstructionID)
            Case 218 'Client Selects Attachment Directions
                parmValue = GetWindowInstructionValue_Case218(SourceWindow, AssemblyID, InstructionID)
            Case 699
                parmValue = GetWindowInstructionValue_Case699(SourceWindow, AssemblyID, InstructionID)
            Case 216 'One or More Attachments Exist
                parmValue = GetWindowInstructionValue_Case216(SourceWindow, AssemblyID, InstructionID)
            Case 1001 'Spec Type Deliverable
                parmValue = GetWindowInstructionValue_Case1001(SourceWindow, AssemblyID, InstructionID)
            ' 985 to 988 hold the guidance controlled document initials, effective date, version
            ' date and composed effective date. 916 and 984 are further effective dates with
            ' helpers of their own.
            Case 988 'Composed Guidance Controlled Document Effective Date
                parmValue = GetWindowInstructionValue_Case988(SourceWindow, AssemblyID, InstructionID)
            Case 987 'Guidance Controlled Document Version Date
                parmValue = GetWindowInstructionValue_Case987(SourceWindow, AssemblyID, InstructionID)
            Case 985 'Guidance Controlled Document Initials
                parmValue = GetWindowInstructionValue_Case985(SourceWindow, AssemblyID, InstructionID)
            Case 986 'Guidance Controlled Document Effective Date
                parmValue = GetWindowInstructionValue_Case986(SourceWindow, AssemblyID, InstructionID)
            Case 233 'Accreditation Requirement Formatted
                parmValue = GetWindowInstructionValue_Case233(SourceWindow, AssemblyID, InstructionID)
            ' The count zone, 611, sits among the grid cell numbers but is not a cell. The special
            ' grid is 619, further down.
            Case 611 'Pcm Count Zone
                parmValue = GetWindowInstructionValue_Case611(SourceWindow, AssemblyID, InstructionID)
            ' The Pcm count grid is not numbered in row and column order. Column A row 1 is 602
            ' and column B row 1 is 597; row 2 is 603 and 607; row 10 is 610 and 598. Never
            ' compute a cell's number from its row and column; look each one up in this list.
            Case 597 'Pcm Count Column B Row 1
                parmValue = GetWindowInstructionValue_Case597(SourceWindow, AssemblyID, InstructionID)
            Case 603 'Pcm Count Column A Row 2
                parmValue = GetWindowInstructionValue_Case603(SourceWindow, AssemblyID, InstructionID)
            Case 607 'Pcm Count Column B Row 2
                parmValue = GetWindowInstructionValue_Case607(SourceWindow, AssemblyID, InstructionID)
            Case 228 'Pcm Preparation - Asbestos Standard
                parmValue = GetWindowInstructionValue_Case228(SourceWindow, AssemblyID, InstructionID)
            Case 238 'Customer Notes Container
                parmValue = GetWindowInstructionValue_Case238(SourceWindow, AssemblyID, InstructionID)
            Case 612 'Pcm Count Column A Row 3
                parmValue = GetWindowInstructionValue_Case612(SourceWindow, AssemblyID, InstructionID)
            Case 599 'Pcm Count Column B Row 3
                parmValue = GetWindowInstructionValue_Case599(SourceWindow, AssemblyID, InstructionID)
            Case 604 'Pcm Count Column A Row 4
                parmValue = GetWindowInstructionValue_Case604(SourceWindow, AssemblyID, InstructionID)
            Case 608 'Pcm Count Column B Row 4
                parmValue = GetWindowInstructionValue_Case608(SourceWindow, AssemblyID, InstructionID)
            Case 237 'Toc Description
                parmValue = GetWindowInstructionValue_Case237(SourceWindow, AssemblyID, InstructionID)
            Case 593 'Pcm Count Column B Row 5
                parmValue = GetWindowInstructionValue_Case593(SourceWindow, AssemblyID, InstructionID)
            Case 613 'Pcm Count Column A Row 5
                parmValue = GetWindowInstructionValue_Case613(SourceWindow, AssemblyID, InstructionID)
            Case 600 'Pcm Count Column A Row 6
                parmValue = GetWindowInstructionValue_Case600(SourceWindow, AssemblyID, InstructionID)
            Case 605 'Pcm Count Column B Row 6
                parmValue = GetWindowInstructionValue_Case605(SourceWindow, AssemblyID, InstructionID)
            Case 609 'Pcm Count Column A Row 7
                parmValue = GetWindowInstructionValue_Case609(SourceWindow, AssemblyID, InstructionID)
            Case 591 'Pcm Count Column B Row 7
                parmValue = GetWindowInstructionValue_Case591(SourceWindow, AssemblyID, InstructionID)
            Case 594 'Pcm Count Column A Row 8
                parmValue = GetWindowInstructionValue_Case594(SourceWindow, AssemblyID, InstructionID)
            Case 614 'Pcm Count Column B Row 8
                parmValue = GetWindowInstructionValue_Case614(SourceWindow, AssemblyID, InstructionID)
            Case 601 'Pcm Count Column A Row 9
                parmValue = GetWindowInstructionValue_Case601(SourceWindow, AssemblyID, InstructionID)
            Case 606 'Pcm Count Column B Row 9
                parmValue = GetWindowInstructionValue_Case606(SourceWindow, AssemblyID, InstructionID)
            Case 610 'Pcm Count Column A Row 10
                parmValue = GetWindowInstructionValue_Case610(SourceWindow, AssemblyID, InstructionID)
            Case 598 'Pcm Count Column B Row 10
                parmValue = GetWindowInstructionValue_Case598(SourceWindow, AssemblyID, InstructionID)
            Case 602 'Pcm Count Column A Row 1
                parmValue = GetWindowInstructionValue_Case602(SourceWindow, AssemblyID, InstructionID)
            Case 615
                parmValue = GetWindowInstructionValue_Case615(SourceWindow, AssemblyID, InstructionID)
            Case 650 'Slide Preparation Composed Dispersion
                parmValue = GetWindowInstructionValue_Case650(SourceWindow, AssemblyID, InstructionID)
            Case 236 'Qc Donut
                parmValue = GetWindowInstructionValue_Case236(SourceWindow, AssemblyID, InstructionID)
            Case 649 'Slide Preparation Composed Slide Interpretation
                parmValue = GetWindowInstructionValue_Case649(SourceWindow, AssemblyID, InstructionID)
            Case 926
                parmValue = GetWindowInstructionValue_Case926(SourceWindow, AssemblyID, InstructionID)
            Case 661 'Client Results Title
                parmValue = GetWindowInstructionValue_Case661(SourceWindow, AssemblyID, InstructionID)
            Case 707 'Customer Notes Delivery Link
                parmValue = GetWindowInstructionValue_Case707(SourceWindow, AssemblyID, InstructionID)
            Case 706 'Customer Notes Delivery Entity
                parmValue = GetWindowInstructionValue_Case706(SourceWindow, AssemblyID, InstructionID)
            Case 708
                parmValue = GetWindowInstructionValue_Case708(SourceWindow, AssemblyID, InstructionID)
            Case 596 'Customer Information
                parmValue = GetWindowInstructionValue_Case596(SourceWindow, AssemblyID, InstructionID)
            Case 517 'Slide Preparation
                parmValue = GetWindowInstructionValue_Case517(SourceWindow, AssemblyID, InstructionID)
            Case 665 'Chronic Beryllium Required Detection Limits (μg/wipe)
                parmValue = GetWindowInstructionValue_Case665(SourceWindow, AssemblyID, InstructionID)
            Case 666 'Chronic Beryllium Required Detection Limits (μg/filter)
                parmValue = GetWindowInstructionValue_Case666(SourceWindow, AssemblyID, InstructionID)
            Case 802 'Type of Findings
                parmValue = GetWindowInstructionValue_Case802(SourceWindow, AssemblyID, InstructionID)
            Case 690 'Composed Custom Sampling Information
                parmValue = GetWindowInstructionValue_Case690(SourceWindow, AssemblyID, InstructionID)
            Case 689 'Deliver To Entry
                parmValue = GetWindowInstructionValue_Case689(SourceWindow, AssemblyID, InstructionID)
            Case 984 'Z33 1 Effective Date
                parmValue = GetWindowInstructionValue_Case984(SourceWindow, AssemblyID, InstructionID)
            Case 864 'Radon Report Sample Type Comprised Of All Sample Types
                parmValue = GetWindowInstructionValue_Case864(SourceWindow, AssemblyID, InstructionID)
            Case 948
                parmValue = GetWindowInstructionValue_Case948(SourceWindow, AssemblyID, InstructionID)
            Case 947 'Dust Wipe Report Id Title
                parmValue = GetWindowInstructionValue_Case947(SourceWindow, AssemblyID, InstructionID)
            Case 946 'Bulk Analytical Report Blank Title
                parmValue = GetWindowInstructionValue_Case946(SourceWindow, AssemblyID, InstructionID)
            Case 950 'Composed Bulk Reports Location Type Research Method
                parmValue = GetWindowInstructionValue_Case950(SourceWindow, AssemblyID, InstructionID)
            Case 945 'Bulk Analytical Reports Blank Title
                parmValue = GetWindowInstructionValue_Case945(SourceWindow, AssemblyID, InstructionID)
            Case 949 'Bulk Qc Reports Cas 1 Qc Percent Recovery Column Not Present
                parmValue = GetWindowInstructionValue_Case949(SourceWindow, AssemblyID, InstructionID)
            Case 267 'Dust Wipe Header
                parmValue = GetWindowInstructionValue_Case267(SourceWindow, AssemblyID, InstructionID)
            Case 944
                parmValue = GetWindowInstructionValue_Case944(SourceWindow, AssemblyID, InstructionID)
            Case 943 'Composed P Cm Result Data Bulk Sampling Technique
                parmValue = GetWindowInstructionValue_Case943(SourceWindow, AssemblyID, InstructionID)
            Case 519 'Ccrm Rec
                parmValue = GetWindowInstructionValue_Case519(SourceWindow, AssemblyID, InstructionID)
            Case 520 'Ccrm Cv
                parmValue = GetWindowInstructionValue_Case520(SourceWindow, AssemblyID, InstructionID)
            Case 521 'Ccrm Repeatable
                parmValue = GetWindowInstructionValue_Case521(SourceWindow, AssemblyID, InstructionID)
            Case 522 'Ccrm Reproducible
                parmValue = GetWindowInstructionValue_Case522(SourceWindow, AssemblyID, InstructionID)
            Case 619 'Pcm Count Special Grid
                parmValue = GetWindowInstructionValue_Case619(SourceWindow, AssemblyID, InstructionID)
            Case 621 'Throw Count Deliverable
                parmValue = GetWindowInstructionValue_Case621(SourceWindow, AssemblyID, InstructionID)
            Case 456 'Custom Parameters Calibration Title
                parmValue = GetWindowInstructionValue_Case456(SourceWindow, AssemblyID, InstructionID)
            Case 457 'Custom Parameters Calibration Composed Equipment Data
                parmValue = GetWindowInstructionValue_Case457(SourceWindow, AssemblyID, InstructionID)
            Case 458 'Custom Parameters Calibration Composed Standard Data
                parmValue = GetWindowInstructionValue_Case458(SourceWindow, AssemblyID, InstructionID)
            Case 459 'Custom Parameters Calibration Composed Parameter Data
                parmValue = GetWindowInstructionValue_Case459(SourceWindow, AssemblyID, InstructionID)
            Case 989 'Custom Parameters Air Pump Calibration Title
                parmValue = GetWindowInstructionValue_Case989(SourceWindow, AssemblyID, InstructionID)
            Case 990 'Custom Parameters Calibration Composed Additional Information
                parmValue = GetWindowInstructionValue_Case990(SourceWindow, AssemblyID, InstructionID)
            Case 997 'Type of Equipment Calibrated
                parmValue = GetWindowInstructionValue_Case997(SourceWindow, AssemblyID, InstructionID)
            Case 1131 'Air Only Header
                parmValue = GetWindowInstructionValue_Case1131(SourceWindow, AssemblyID, InstructionID)
            ' Gas 1 comes after gases 2 and 3 in numbering (213 against 210 and 211), so a loop
            ' over consecutive numbers would not visit the gases in order.
            Case 213 'Pressurization Gas 1
                parmValue = GetWindowInstructionValue_Case213(SourceWindow, AssemblyID, InstructionID)
            Case 212 'Pressurization Curve Number
                parmValue = GetWindowInstructionValue_Case212(SourceWindow, AssemblyID, InstructionID)
            Case 645 'Dilution Factor Exists Question
                parmValue = GetWindowInstructionValue_Case645(SourceWindow, AssemblyID, InstructionID)
            Case 696
                parmValue = GetWindowInstructionValue_Case696(SourceWindow, AssemblyID, InstructionID)
            Case 697 'Attestation Question 22 Answer
                parmValue = GetWindowInstructionValue_Case697(SourceWindow, AssemblyID, InstructionID)
            Case 673 'Approves Question
                parmValue = GetWindowInstructionValue_Case673(SourceWindow, AssemblyID, InstructionID)
            Case 711 'Attestation Question Answer 24
                parmValue = GetWindowInstructionValue_Case711(SourceWindow, AssemblyID, InstructionID)
            Case 712 'Attestation Question Answer 25
                parmValue = GetWindowInstructionValue_Case712(SourceWindow, AssemblyID, InstructionID)
            Case 532 'ACGIH Qualitative Fibrous Matrix
                parmValue = GetWindowInstructionValue_Case532(SourceWindow, AssemblyID, InstructionID)
            Case 675 'Client First Name
                parmValue = GetWindowInstructionValue_Case675(SourceWindow, AssemblyID, InstructionID)
            Case 674
                parmValue = GetWindowInstructionValue_Case674(SourceWindow, AssemblyID, InstructionID)
            ' Omission values 1 to 3 are 481 to 483. The header is 480 and the scenarios 471; each
            ' is its own lookup.
            Case 481 'Omission Values 1
                parmValue = GetWindowInstructionValue_Case481(SourceWindow, AssemblyID, InstructionID)
            Case 482 'Omission Values 2
                parmValue = GetWindowInstructionValue_Case482(SourceWindow, AssemblyID, InstructionID)
            Case 483 'Omission Values 3
                parmValue = GetWindowInstructionValue_Case483(SourceWindow, AssemblyID, InstructionID)
            Case 738
                parmValue = GetWindowInstructionValue_Case738(SourceWindow, AssemblyID, InstructionID)
            Case 735 'OshDeptEmployeeNum
                parmValue = GetWindowInstructionValue_Case735(SourceWindow, AssemblyID, InstructionID)
            Case 736 'OshDeptOrganization
                parmValue = GetWindowInstructionValue_Case736(SourceWindow, AssemblyID, InstructionID)
            Case 737 'OshDeptReportJobName
                parmValue = GetWindowInstructionValue_Case737(SourceWindow, AssemblyID, InstructionID)
            Case 523 'Packing Material
                parmValue = GetWindowInstructionValue_Case523(SourceWindow, AssemblyID, InstructionID)
            Case 446 'Students
                parmValue = GetWindowInstructionValue_Case446(SourceWindow, AssemblyID, InstructionID)
            Case 940 'Sampling Time
                parmValue = GetWindowInstructionValue_Case940(SourceWindow, AssemblyID, InstructionID)
            Case 998 'Incomplete Location Flag
                parmValue = GetWindowInstructionValue_Case998(SourceWindow, AssemblyID, InstructionID)
            Case 999 'General Comments
                parmValue = GetWindowInstructionValue_Case999(SourceWindow, AssemblyID, InstructionID)
            Case 732
                parmValue = GetWindowInstructionValue_Case732(SourceWindow, AssemblyID, InstructionID)
            Case 1059 'Composed Job Contact Information
                parmValue = GetWindowInstructionValue_Case1059(SourceWindow, AssemblyID, InstructionID)
            Case 1060 'Telephone
                parmValue = GetWindowInstructionValue_Case1060(SourceWindow, AssemblyID, InstructionID)
            Case 1061 'Email
                parmValue = GetWindowInstructionValue_Case1061(SourceWindow, AssemblyID, InstructionID)
            Case 1125
                parmValue = GetWindowInstructionValue_Case1125(SourceWindow, AssemblyID, InstructionID)
            Case 413 'Modified Flag CumBiSt
                parmValue = GetWindowInstructionValue_Case413(SourceWindow, AssemblyID, InstructionID)
            Case 492 'Permissible Exposure Limit NIOSH
                parmValue = GetWindowInstructionValue_Case492(SourceWindow, AssemblyID, InstructionID)
            Case 821 'Composed DamageCode
                parmValue = GetWindowInstructionValue_Case821(SourceWindow, AssemblyID, InstructionID)
            Case 819 'DamageCode
                parmValue = GetWindowInstructionValue_Case819(SourceWindow, AssemblyID, InstructionID)
            Case 820 'Composed Damage For Deliverable
                parmValue = GetWindowInstructionValue_Case820(SourceWindow, AssemblyID, InstructionID)
            Case 823 'Damage For Deliverable
                parmValue = GetWindowInstructionValue_Case823(SourceWindow, AssemblyID, InstructionID)
            Case 1041 'Analysis Approved Date
                parmValue = GetWindowInstructionValue_Case1041(SourceWindow, AssemblyID, InstructionID)
            Case 1042
                parmValue = GetWindowInstructionValue_Case1042(SourceWindow, AssemblyID, InstructionID)
            Case 1045
                parmValue = GetWindowInstructionValue_Case1045(SourceWindow, AssemblyID, InstructionID)
            Case 546 'Analysis' Data File Name
                parmValue = GetWindowInstructionValue_Case546(SourceWindow, AssemblyID, InstructionID)
            Case 241 'Dimension X
                parmValue = GetWindowInstructionValue_Case241(SourceWindow, AssemblyID, InstructionID)
            Case 478 'Check for Comments
                parmValue = GetWindowInstructionValue_Case478(SourceWindow, AssemblyID, InstructionID)
            Case 815 'Ito Four Point Uncertainty Entry
                parmValue = GetWindowInstructionValue_Case815(SourceWindow, AssemblyID, InstructionID)
            Case 826 'Bill to Organization Date
                parmValue = GetWindowInstructionValue_Case826(SourceWindow, AssemblyID, InstructionID)
            Case 982 'Z33 1 Z88 55 Formula
                parmValue = GetWindowInstructionValue_Case982(SourceWindow, AssemblyID, InstructionID)
            Case 936 'Spore Type Group Title
                parmValue = GetWindowInstructionValue_Case936(SourceWindow, AssemblyID, InstructionID)
            Case 623 'Oven Temp Correction Question
                parmValue = GetWindowInstructionValue_Case623(SourceWindow, AssemblyID, InstructionID)
            Case 879 'Attestation
                parmValue = GetWindowInstructionValue_Case879(SourceWindow, AssemblyID, InstructionID)
            Case 242 'Dimension Y
                parmValue = GetWindowInstructionValue_Case242(SourceWindow, AssemblyID, InstructionID)
            Case 845 'Gas Meter Information
                parmValue = GetWindowInstructionValue_Case845(SourceWindow, AssemblyID, InstructionID)
            Case 644 'Dilution Factor Question
                parmValue = GetWindowInstructionValue_Case644(SourceWindow, AssemblyID, InstructionID)
            Case 526 'Respirability Selector Pore Size
                parmValue = GetWindowInstructionValue_Case526(SourceWindow, AssemblyID, InstructionID)
            Case 240 'Porosity
                parmValue = GetWindowInstructionValue_Case240(SourceWindow, AssemblyID, InstructionID)
            Case 671
                parmValue = GetWindowInstructionValue_Case671(SourceWindow, AssemblyID, InstructionID)
            Case 260 'Desired Pore Size
                parmValue = GetWindowInstructionValue_Case260(SourceWindow, AssemblyID, InstructionID)
            Case 670 'Required Detection Limits (μg/Wipe)
                parmValue = GetWindowInstructionValue_Case670(SourceWindow, AssemblyID, InstructionID)
            ' Same label as 655, but a separate lookup. Editing this helper does not affect 655.
            Case 430 'Deliverable Specification
                parmValue = GetWindowInstructionValue_Case430(SourceWindow, AssemblyID, InstructionID)
            Case 545 'Analysis' Data Key Name
                parmValue = GetWindowInstructionValue_Case545(SourceWindow, AssemblyID, InstructionID)
            Case 230 'Share
                parmValue = GetWindowInstructionValue_Case230(SourceWindow, AssemblyID, InstructionID)
            Case 620 'Slide Size
                parmValue = GetWindowInstructionValue_Case620(SourceWindow, AssemblyID, InstructionID)
            Case 660 'Client Data
                parmValue = GetWindowInstructionValue_Case660(SourceWindow, AssemblyID, InstructionID)
            Case 1122 'Delivery Address Line 1
                parmValue = GetWindowInstructionValue_Case1122(SourceWindow, AssemblyID, InstructionID)
            Case 1040
                parmValue = GetWindowInstructionValue_Case1040(SourceWindow, AssemblyID, InstructionID)
            Case 664 'Approved Completion
                parmValue = GetWindowInstructionValue_Case664(SourceWindow, AssemblyID, InstructionID)
            Case 1128 'Primary Label Text
                parmValue = GetWindowInstructionValue_Case1128(SourceWindow, AssemblyID, InstructionID)
            Case 420 'Classification Number
                parmValue = GetWindowInstructionValue_Case420(SourceWindow, AssemblyID, InstructionID)
            Case 589 'Filter Orientation
                parmValue = GetWindowInstructionValue_Case589(SourceWindow, AssemblyID, InstructionID)
            Case 588 'Filter Center
                parmValue = GetWindowInstructionValue_Case588(SourceWindow, AssemblyID, InstructionID)
            Case 531 'Visibly Serrated Round Orifice Question
                parmValue = GetWindowInstructionValue_Case531(SourceWindow, AssemblyID, InstructionID)
            Case 484 'Dependencies
                parmValue = GetWindowInstructionValue_Case484(SourceWindow, AssemblyID, InstructionID)
            Case 530
                parmValue = GetWindowInstructionValue_Case530(SourceWindow, AssemblyID, InstructionID)
            Case 529 'Manufacturer Model
                parmValue = GetWindowInstructionValue_Case529(SourceWindow, AssemblyID, InstructionID)
            Case 527 'Respirability Selector Port
                parmValue = GetWindowInstructionValue_Case527(SourceWindow, AssemblyID, InstructionID)
            Case 958 'Composed Deliverable Id Title Line
                parmValue = GetWindowInstructionValue_Case958(SourceWindow, AssemblyID, InstructionID)
            Case 24 'Batch Cert Flag
                parmValue = GetWindowInstructionValue_Case24(SourceWindow, AssemblyID, InstructionID)
            Case 544 'Sampling Media Lot Number
                parmValue = GetWindowInstructionValue_Case544(SourceWindow, AssemblyID, InstructionID)
            Case 551 'Sampling Media Type
                parmValue = GetWindowInstructionValue_Case551(SourceWindow, AssemblyID, InstructionID)
            Case 584 'Sampling Media Material
                parmValue = GetWindowInstructionValue_Case584(SourceWindow, AssemblyID, InstructionID)
            Case 195 'Multimetabolites Option
                parmValue = GetWindowInstructionValue_Case195(SourceWindow, AssemblyID, InstructionID)
            Case 554 'On Line Name
                parmValue = GetWindowInstructionValue_Case554(SourceWindow, AssemblyID, InstructionID)
            Case 959
                parmValue = GetWindowInstructionValue_Case959(SourceWindow, AssemblyID, InstructionID)
            Case 33 'Paragraph Location
                parmValue = GetWindowInstructionValue_Case33(SourceWindow, AssemblyID, InstructionID)
            Case 424 'Method
                parmValue = GetWindowInstructionValue_Case424(SourceWindow, AssemblyID, InstructionID)
            Case 799
                parmValue = GetWindowInstructionValue_Case799(SourceWindow, AssemblyID, InstructionID)
            Case 798 'Asbestos Reports Share Page Field
                parmValue = GetWindowInstructionValue_Case798(SourceWindow, AssemblyID, InstructionID)
            Case 800 'Asbestos Reports Results Data
                parmValue = GetWindowInstructionValue_Case800(SourceWindow, AssemblyID, InstructionID)
            Case 755 'Heading Element
                parmValue = GetWindowInstructionValue_Case755(SourceWindow, AssemblyID, InstructionID)
            Case 938
                parmValue = GetWindowInstructionValue_Case938(SourceWindow, AssemblyID, InstructionID)
            Case 939 'Composed Sediment Data
                parmValue = GetWindowInstructionValue_Case939(SourceWindow, AssemblyID, InstructionID)
            Case 758 'Sample Location Composed Parent Section Data
                parmValue = GetWindowInstructionValue_Case758(SourceWindow, AssemblyID, InstructionID)
            Case 922
                parmValue = GetWindowInstructionValue_Case922(SourceWindow, AssemblyID, InstructionID)
            Case 796
                parmValue = GetWindowInstructionValue_Case796(SourceWindow, AssemblyID, InstructionID)
            Case 793 'Fibers Reports Fungal Spores Lower Confidence Limit Header
                parmValue = GetWindowInstructionValue_Case793(SourceWindow, AssemblyID, InstructionID)
            Case 790 'Fibers Reports Methods
                parmValue = GetWindowInstructionValue_Case790(SourceWindow, AssemblyID, InstructionID)
            Case 795 'Asbestos Reports Lower Confidence Limit Header
                parmValue = GetWindowInstructionValue_Case795(SourceWindow, AssemblyID, InstructionID)
            Case 992 'ResQC Page Number Universal Guidance Controlled Footers
                parmValue = GetWindowInstructionValue_Case992(SourceWindow, AssemblyID, InstructionID)
            Case 993 'Date Time Universal Guidance Controlled Footers
                parmValue = GetWindowInstructionValue_Case993(SourceWindow, AssemblyID, InstructionID)
            Case 980 'NVLAP Asbestos
                parmValue = GetWindowInstructionValue_Case980(SourceWindow, AssemblyID, InstructionID)
            Case 923 'Composed ZALDETIA Based Homogenize Data 5
                parmValue = GetWindowInstructionValue_Case923(SourceWindow, AssemblyID, InstructionID)
            Case 797 'Asbestos Reports Percent Lower Confidence Limit
                parmValue = GetWindowInstructionValue_Case797(SourceWindow, AssemblyID, InstructionID)
            Case 792 'Fibers Reports Perfact Footnote
                parmValue = GetWindowInstructionValue_Case792(SourceWindow, AssemblyID, InstructionID)
            Case 981 'NVLAP PCM
                parmValue = GetWindowInstructionValue_Case981(SourceWindow, AssemblyID, InstructionID)
            Case 794 'Asbestos Reports Perfact Footnote
                parmValue = GetWindowInstructionValue_Case794(SourceWindow, AssemblyID, InstructionID)
            Case 928 'Attestation Question Attachments Nested Page 22
                parmValue = GetWindowInstructionValue_Case928(SourceWindow, AssemblyID, InstructionID)
            Case 924 'Composed Final Homogenize Data
                parmValue = GetWindowInstructionValue_Case924(SourceWindow, AssemblyID, InstructionID)
            Case 925 'Composed Reported Homogenize Data
                parmValue = GetWindowInstructionValue_Case925(SourceWindow, AssemblyID, InstructionID)
            Case 966 'Deliverable Analytical Component Id
                parmValue = GetWindowInstructionValue_Case966(SourceWindow, AssemblyID, InstructionID)
            Case 955 'Spore Trap Only Data
                parmValue = GetWindowInstructionValue_Case955(SourceWindow, AssemblyID, InstructionID)
            Case 791 'Fibers Reports Latex Footnote
                parmValue = GetWindowInstructionValue_Case791(SourceWindow, AssemblyID, InstructionID)
            Case 942 'Deliverable Composed
                parmValue = GetWindowInstructionValue_Case942(SourceWindow, AssemblyID, InstructionID)
            Case 967 'Parent Header Analysis Component Id
                parmValue = GetWindowInstructionValue_Case967(SourceWindow, AssemblyID, InstructionID)
            Case 772
                parmValue = GetWindowInstructionValue_Case772(SourceWindow, AssemblyID, InstructionID)
            Case 804 'Composed Fibers Data
                parmValue = GetWindowInstructionValue_Case804(SourceWindow, AssemblyID, InstructionID)
            Case 1129 'Microarray ASTM Chapter Header
                parmValue = GetWindowInstructionValue_Case1129(SourceWindow, AssemblyID, InstructionID)
            Case 760 'Sample Location Section Header Composed Parent Text
                parmValue = GetWindowInstructionValue_Case760(SourceWindow, AssemblyID, InstructionID)
            Case 831 'Sample Based Composed Homogenize Measured Data
                parmValue = GetWindowInstructionValue_Case831(SourceWindow, AssemblyID, InstructionID)
            Case 881 'Sample Location Metal Concentration Reports
                parmValue = GetWindowInstructionValue_Case881(SourceWindow, AssemblyID, InstructionID)
            Case 830 'Composed Location Co2 Reports
                parmValue = GetWindowInstructionValue_Case830(SourceWindow, AssemblyID, InstructionID)
            Case 882 'Composed Metal Analytes
                parmValue = GetWindowInstructionValue_Case882(SourceWindow, AssemblyID, InstructionID)
            Case 739 'Composed Parent Metal Display
                parmValue = GetWindowInstructionValue_Case739(SourceWindow, AssemblyID, InstructionID)
            Case 743 'Sample Location Reconcile Preserve Lab Ids CP
                parmValue = GetWindowInstructionValue_Case743(SourceWindow, AssemblyID, InstructionID)
            Case 744
                parmValue = GetWindowInstructionValue_Case744(SourceWindow, AssemblyID, InstructionID)
            Case 740 'Common Lab Test Batch Id Child CP
                parmValue = GetWindowInstructionValue_Case740(SourceWindow, AssemblyID, InstructionID)
            Case 763 'Test Item Original Discrete Measured Data
                parmValue = GetWindowInstructionValue_Case763(SourceWindow, AssemblyID, InstructionID)
            Case 762 'Aggregate Measured Data
                parmValue = GetWindowInstructionValue_Case762(SourceWindow, AssemblyID, InstructionID)
            Case 764 'Aggregate Measured Data Reconcile Qc
                parmValue = GetWindowInstructionValue_Case764(SourceWindow, AssemblyID, InstructionID)
            Case 1110 'Sample Location See Also Section
                parmValue = GetWindowInstructionValue_Case1110(SourceWindow, AssemblyID, InstructionID)
            Case 1133 'Sample Location Prep Composed Preparation
                parmValue = GetWindowInstructionValue_Case1133(SourceWindow, AssemblyID, InstructionID)
            Case 1132 'Sample Location Prep Calculated Cf Entity
                parmValue = GetWindowInstructionValue_Case1132(SourceWindow, AssemblyID, InstructionID)
            Case 1062 'Sample Location Analysis Methods Summary
                parmValue = GetWindowInstructionValue_Case1062(SourceWindow, AssemblyID, InstructionID)
            Case 956 'Spore Trap NVLAP
                parmValue = GetWindowInstructionValue_Case956(SourceWindow, AssemblyID, InstructionID)
            Case 1063 'Delivered Sample Composed Attachment Data
                parmValue = GetWindowInstructionValue_Case1063(SourceWindow, AssemblyID, InstructionID)
            Case 842 'Sample Preservation Reports
                parmValue = GetWindowInstructionValue_Case842(SourceWindow, AssemblyID, InstructionID)
            Case 1064
                parmValue = GetWindowInstructionValue_Case1064(SourceWindow, AssemblyID, InstructionID)
            Case 843 'Clientspectied Text Instruction
                parmValue = GetWindowInstructionValue_Case843(SourceWindow, AssemblyID, InstructionID)
            Case 835 'Deliverable Preservation Report Composed Data
                parmValue = GetWindowInstructionValue_Case835(SourceWindow, AssemblyID, InstructionID)
            Case 844 'Global Control Sample Preservation Report
                parmValue = GetWindowInstructionValue_Case844(SourceWindow, AssemblyID, InstructionID)
            Case 836 'Deliverable Result Data Preservation Report Composed Data
                parmValue = GetWindowInstructionValue_Case836(SourceWindow, AssemblyID, InstructionID)
            Case 837 'Sample Based Chemical Based Preservation Report
                parmValue = GetWindowInstructionValue_Case837(SourceWindow, AssemblyID, InstructionID)
            Case 838 'Sample Based Chemical Based Preservation Report Composed Data Output
                parmValue = GetWindowInstructionValue_Case838(SourceWindow, AssemblyID, InstructionID)
            Case 839 'Sample Based Result Based Preservation Report
                parmValue = GetWindowInstructionValue_Case839(SourceWindow, AssemblyID, InstructionID)
            Case 1082
                parmValue = GetWindowInstructionValue_Case1082(SourceWindow, AssemblyID, InstructionID)
            ' Third number with the 'Work Phone' label, after 1056 and 1086. It reaches its own
            ' helper.
            Case 1084 'Work Phone
                parmValue = GetWindowInstructionValue_Case1084(SourceWindow, AssemblyID, InstructionID)
            Case 901 'Total Air Volume Lt
                parmValue = GetWindowInstructionValue_Case901(SourceWindow, AssemblyID, InstructionID)
            Case 899
                parmValue = GetWindowInstructionValue_Case899(SourceWindow, AssemblyID, InstructionID)
            Case 892 'Improperly Marked
                parmValue = GetWindowInstructionValue_Case892(SourceWindow, AssemblyID, InstructionID)
            Case 893 'Improperly Marked Title
                parmValue = GetWindowInstructionValue_Case893(SourceWindow, AssemblyID, InstructionID)
            Case 745 'Sample Location Sample Location Cf Entity
                parmValue = GetWindowInstructionValue_Case745(SourceWindow, AssemblyID, InstructionID)
            Case 935 'Deliverable Item Group Id
                parmValue = GetWindowInstructionValue_Case935(SourceWindow, AssemblyID, InstructionID)
            Case 754 'Deliverable Site Description
                parmValue = GetWindowInstructionValue_Case754(SourceWindow, AssemblyID, InstructionID)
            Case 1137 'Deliverable Item Fingerprint Code
                parmValue = GetWindowInstructionValue_Case1137(SourceWindow, AssemblyID, InstructionID)
            Case 635 'Preparation Date
                parmValue = GetWindowInstructionValue_Case635(SourceWindow, AssemblyID, InstructionID)
            Case 636 'Extraction Batch Id
                parmValue = GetWindowInstructionValue_Case636(SourceWindow, AssemblyID, InstructionID)
            Case 750 'Preparation Reports
                parmValue = GetWindowInstructionValue_Case750(SourceWindow, AssemblyID, InstructionID)
            Case 634 'Preparation Method
                parmValue = GetWindowInstructionValue_Case634(SourceWindow, AssemblyID, InstructionID)
            Case 637 'Dilution Factor
                parmValue = GetWindowInstructionValue_Case637(SourceWindow, AssemblyID, InstructionID)
            Case 638 'Preparation Weight
                parmValue = GetWindowInstructionValue_Case638(SourceWindow, AssemblyID, InstructionID)
            Case 983 'Deliverable Analysis Method Revision
                parmValue = GetWindowInstructionValue_Case983(SourceWindow, AssemblyID, InstructionID)
            Case 786 'Preparation Sample Composite Devision Instruction
                parmValue = GetWindowInstructionValue_Case786(SourceWindow, AssemblyID, InstructionID)
            Case 787 'Sample Location Prep Sample Composite Division Instruction
                parmValue = GetWindowInstructionValue_Case787(SourceWindow, AssemblyID, InstructionID)
            Case 777 'Prep Volume Or Weight
                parmValue = GetWindowInstructionValue_Case777(SourceWindow, AssemblyID, InstructionID)
            Case 785 'Sample Location Protocol Scenarios
                parmValue = GetWindowInstructionValue_Case785(SourceWindow, AssemblyID, InstructionID)
            Case 782 'Client Specified Text Instruction
                parmValue = GetWindowInstructionValue_Case782(SourceWindow, AssemblyID, InstructionID)
            Case 776 'Analysis Location Composed Sample Data
                parmValue = GetWindowInstructionValue_Case776(SourceWindow, AssemblyID, InstructionID)
            Case 778 'Analysis Location Composed Constituents Data
                parmValue = GetWindowInstructionValue_Case778(SourceWindow, AssemblyID, InstructionID)
            Case 779 'Reconciled Result Data Composed Analysis Data
                parmValue = GetWindowInstructionValue_Case779(SourceWindow, AssemblyID, InstructionID)
            Case 816 'Reconciled Deliverable Final Results
                parmValue = GetWindowInstructionValue_Case816(SourceWindow, AssemblyID, InstructionID)
            Case 825 'ITF Reporting Reports
                parmValue = GetWindowInstructionValue_Case825(SourceWindow, AssemblyID, InstructionID)
            Case 853 'Prep Volume Comparison Reports
                parmValue = GetWindowInstructionValue_Case853(SourceWindow, AssemblyID, InstructionID)
            Case 847 'Sample Prep Relationship Reports
                parmValue = GetWindowInstructionValue_Case847(SourceWindow, AssemblyID, InstructionID)
            Case 858 'Qa Qc Comparison Reports
                parmValue = GetWindowInstructionValue_Case858(SourceWindow, AssemblyID, InstructionID)
            Case 855 'Result Comparison Reports
                parmValue = GetWindowInstructionValue_Case855(SourceWindow, AssemblyID, InstructionID)
            Case 852 'Prep Date Comparison Instruction
                parmValue = GetWindowInstructionValue_Case852(SourceWindow, AssemblyID, InstructionID)
            Case 912 'Electronic Report Field Reports And Instructions
                parmValue = GetWindowInstructionValue_Case912(SourceWindow, AssemblyID, InstructionID)
            Case 854 'Comparison Option
                parmValue = GetWindowInstructionValue_Case854(SourceWindow, AssemblyID, InstructionID)
            Case 867 'Non Detect Value Reports
                parmValue = GetWindowInstructionValue_Case867(SourceWindow, AssemblyID, InstructionID)
            Case 846 'Cas Instruction
                parmValue = GetWindowInstructionValue_Case846(SourceWindow, AssemblyID, InstructionID)
            Case 849 'Dln Loq Instruction
                parmValue = GetWindowInstructionValue_Case849(SourceWindow, AssemblyID, InstructionID)
            Case 850 'Reporting Limit Instruction
                parmValue = GetWindowInstructionValue_Case850(SourceWindow, AssemblyID, InstructionID)
            Case 848 'Total Noise Instruction
                parmValue = GetWindowInstructionValue_Case848(SourceWindow, AssemblyID, InstructionID)
            Case 860 'Clp Sdg
                parmValue = GetWindowInstructionValue_Case860(SourceWindow, AssemblyID, InstructionID)
            Case 856 'Tag Number Vb
                parmValue = GetWindowInstructionValue_Case856(SourceWindow, AssemblyID, InstructionID)
            Case 916 'Pfge Guidance Controlled Document Effective Date
                parmValue = GetWindowInstructionValue_Case916(SourceWindow, AssemblyID, InstructionID)
            Case 851 'Composed Report Data
                parmValue = GetWindowInstructionValue_Case851(SourceWindow, AssemblyID, InstructionID)
            Case 629 'Digestion Date
                parmValue = GetWindowInstructionValue_Case629(SourceWindow, AssemblyID, InstructionID)
            Case 902 'Highest Count
                parmValue = GetWindowInstructionValue_Case902(SourceWindow, AssemblyID, InstructionID)
            Case 900 'Count Delta
                parmValue = GetWindowInstructionValue_Case900(SourceWindow, AssemblyID, InstructionID)
            Case 641 'SampleConditionSize
                parmValue = GetWindowInstructionValue_Case641(SourceWindow, AssemblyID, InstructionID)
            Case 906 'Start Ending Page
                parmValue = GetWindowInstructionValue_Case906(SourceWindow, AssemblyID, InstructionID)
            Case 834 'Composed Chem Ref Ord
                parmValue = GetWindowInstructionValue_Case834(SourceWindow, AssemblyID, InstructionID)
            Case 880 'Client State Number
                parmValue = GetWindowInstructionValue_Case880(SourceWindow, AssemblyID, InstructionID)
            Case 765 'Site Analyte Prominent Instruction
                parmValue = GetWindowInstructionValue_Case765(SourceWindow, AssemblyID, InstructionID)
            Case 903 'Highest Loq
                parmValue = GetWindowInstructionValue_Case903(SourceWindow, AssemblyID, InstructionID)
            Case 829 'Ref Ord Sdl Comparison Instruction
                parmValue = GetWindowInstructionValue_Case829(SourceWindow, AssemblyID, InstructionID)
            Case 863 'Hierarchy Current
                parmValue = GetWindowInstructionValue_Case863(SourceWindow, AssemblyID, InstructionID)
            Case 932 'Lab Job Log Id
                parmValue = GetWindowInstructionValue_Case932(SourceWindow, AssemblyID, InstructionID)
            Case 751
                parmValue = GetWindowInstructionValue_Case751(SourceWindow, AssemblyID, InstructionID)
            Case 639 'Preparation Volume
                parmValue = GetWindowInstructionValue_Case639(SourceWindow, AssemblyID, InstructionID)
            Case 633 'Preparation Standard
                parmValue = GetWindowInstructionValue_Case633(SourceWindow, AssemblyID, InstructionID)
            Case 840 'Blank Composed Sample Record Data
                parmValue = GetWindowInstructionValue_Case840(SourceWindow, AssemblyID, InstructionID)
            Case 640 'Final Volume Or Weight
                parmValue = GetWindowInstructionValue_Case640(SourceWindow, AssemblyID, InstructionID)
            Case 1038 'Asbestos Analysis Department Data
                parmValue = GetWindowInstructionValue_Case1038(SourceWindow, AssemblyID, InstructionID)
            Case 841 'Volume Basis Composed Preparation Data
                parmValue = GetWindowInstructionValue_Case841(SourceWindow, AssemblyID, InstructionID)
            Case 631 'Preparing Analyst
                parmValue = GetWindowInstructionValue_Case631(SourceWindow, AssemblyID, InstructionID)
            Case 927 'Primary Chemical Record Data Id
                parmValue = GetWindowInstructionValue_Case927(SourceWindow, AssemblyID, InstructionID)
            Case 632 'Preparation Volume Instruction
                parmValue = GetWindowInstructionValue_Case632(SourceWindow, AssemblyID, InstructionID)
            Case 789 'Theoretical Fiber Conc Instruction
                parmValue = GetWindowInstructionValue_Case789(SourceWindow, AssemblyID, InstructionID)
            Case 913 'Preparing Lab Instruction
                parmValue = GetWindowInstructionValue_Case913(SourceWindow, AssemblyID, InstructionID)
            Case 915 'Reporting Unit Instruction
                parmValue = GetWindowInstructionValue_Case915(SourceWindow, AssemblyID, InstructionID)
            Case 914 'Analytical Unit Text Instruction
                parmValue = GetWindowInstructionValue_Case914(SourceWindow, AssemblyID, InstructionID)
            Case 885 'Analytical Unit Instruction
                parmValue = GetWindowInstructionValue_Case885(SourceWindow, AssemblyID, InstructionID)
            Case 883 'Measured Data Use Instruction
                parmValue = GetWindowInstructionValue_Case883(SourceWindow, AssemblyID, InstructionID)
            Case 884 'Sdg Id
                parmValue = GetWindowInstructionValue_Case884(SourceWindow, AssemblyID, InstructionID)
            Case 866 'Dilution Factor Instruction
                parmValue = GetWindowInstructionValue_Case866(SourceWindow, AssemblyID, InstructionID)
            Case 642 'Final Volume Or Weight Instruction
                parmValue = GetWindowInstructionValue_Case642(SourceWindow, AssemblyID, InstructionID)
            Case 752 'Flag Driven Reports
                parmValue = GetWindowInstructionValue_Case752(SourceWindow, AssemblyID, InstructionID)
            Case 832 'Residue Client Samples Instruction
                parmValue = GetWindowInstructionValue_Case832(SourceWindow, AssemblyID, InstructionID)
            Case 921 'Categorized Instruction
                parmValue = GetWindowInstructionValue_Case921(SourceWindow, AssemblyID, InstructionID)
            Case 1108 'Sample Identity Composed Data
                parmValue = GetWindowInstructionValue_Case1108(SourceWindow, AssemblyID, InstructionID)
            Case 1109 'Analytical Attribute Composed Data
                parmValue = GetWindowInstructionValue_Case1109(SourceWindow, AssemblyID, InstructionID)
            Case 889 'Dilution Data Instruction
                parmValue = GetWindowInstructionValue_Case889(SourceWindow, AssemblyID, InstructionID)
            Case 890 'Analytical System Reports
                parmValue = GetWindowInstructionValue_Case890(SourceWindow, AssemblyID, InstructionID)
            Case 888 'Analytical Component Info
                parmValue = GetWindowInstructionValue_Case888(SourceWindow, AssemblyID, InstructionID)
            Case 886 'Point Count Result Reports
                parmValue = GetWindowInstructionValue_Case886(SourceWindow, AssemblyID, InstructionID)
            Case 887 'Point Calibration Instruction
                parmValue = GetWindowInstructionValue_Case887(SourceWindow, AssemblyID, InstructionID)
            Case 747
                parmValue = GetWindowInstructionValue_Case747(SourceWindow, AssemblyID, InstructionID)
            Case 746 'Nested Assembly
                parmValue = GetWindowInstructionValue_Case746(SourceWindow, AssemblyID, InstructionID)
            Case 749 'Aggregate Location Prep Data
                parmValue = GetWindowInstructionValue_Case749(SourceWindow, AssemblyID, InstructionID)
            Case 748 'Aggregate Location Composed Prep Data
                parmValue = GetWindowInstructionValue_Case748(SourceWindow, AssemblyID, InstructionID)
            Case 630 'Instrument Run Id
                parmValue = GetWindowInstructionValue_Case630(SourceWindow, AssemblyID, InstructionID)
            Case 761 'Sample Record Data
                parmValue = GetWindowInstructionValue_Case761(SourceWindow, AssemblyID, InstructionID)
            Case 759 'Sample Record Composed Parent Text
                parmValue = GetWindowInstructionValue_Case759(SourceWindow, AssemblyID, InstructionID)
            Case 742 'Site Composed Parent Data
                parmValue = GetWindowInstructionValue_Case742(SourceWindow, AssemblyID, InstructionID)
            Case 741 'Lab Sub Id
                parmValue = GetWindowInstructionValue_Case741(SourceWindow, AssemblyID, InstructionID)
            Case 757 'Parent Preparation Site Composed Parent Data
                parmValue = GetWindowInstructionValue_Case757(SourceWindow, AssemblyID, InstructionID)
            Case 806 'Particle Size Reports Results Data
                parmValue = GetWindowInstructionValue_Case806(SourceWindow, AssemblyID, InstructionID)
            Case 807 'Particle Size Reports Statistics
                parmValue = GetWindowInstructionValue_Case807(SourceWindow, AssemblyID, InstructionID)
            Case 808 'Particle Size Reports Volume Statistics
                parmValue = GetWindowInstructionValue_Case808(SourceWindow, AssemblyID, InstructionID)
            Case 809 'Particle Size Reports Mass Statistics
                parmValue = GetWindowInstructionValue_Case809(SourceWindow, AssemblyID, InstructionID)
            Case 810 'Particle Size Reports Count Statistics
                parmValue = GetWindowInstructionValue_Case810(SourceWindow, AssemblyID, InstructionID)
            Case 937 'Reconciled Result Data Media Type
                parmValue = GetWindowInstructionValue_Case937(SourceWindow, AssemblyID, InstructionID)
            Case 828 'Qc Outlier Data
                parmValue = GetWindowInstructionValue_Case828(SourceWindow, AssemblyID, InstructionID)
            Case 622 'Vortex Method
                parmValue = GetWindowInstructionValue_Case622(SourceWindow, AssemblyID, InstructionID)
            ' 383 and 934 carry the same label, and 774, 769 and 770 are further lab ID variants.
            ' Each has its own helper.
            Case 934 'Lab Id
                parmValue = GetWindowInstructionValue_Case934(SourceWindow, AssemblyID, InstructionID)
            Case 694 'Criteria Limits Description
                parmValue = GetWindowInstructionValue_Case694(SourceWindow, AssemblyID, InstructionID)
            Case 695 'Criteria In Range
                parmValue = GetWindowInstructionValue_Case695(SourceWindow, AssemblyID, InstructionID)
            Case 426 'Quotation Toc
                parmValue = GetWindowInstructionValue_Case426(SourceWindow, AssemblyID, InstructionID)
            Case 431 'Lab Toc
                parmValue = GetWindowInstructionValue_Case431(SourceWindow, AssemblyID, InstructionID)
            Case 408 'Numeric Entry Title
                parmValue = GetWindowInstructionValue_Case408(SourceWindow, AssemblyID, InstructionID)
            Case 206 'Analysis Method Revision
                parmValue = GetWindowInstructionValue_Case206(SourceWindow, AssemblyID, InstructionID)
            Case 208 'Analysis Type
                parmValue = GetWindowInstructionValue_Case208(SourceWindow, AssemblyID, InstructionID)
            Case 472 'UniformGuidanceDocuments
                parmValue = GetWindowInstructionValue_Case472(SourceWindow, AssemblyID, InstructionID)
            Case 965 'Standard Deviation Stream
                parmValue = GetWindowInstructionValue_Case965(SourceWindow, AssemblyID, InstructionID)
            Case 976 'CaseID
                parmValue = GetWindowInstructionValue_Case976(SourceWindow, AssemblyID, InstructionID)
            Case 582 'Analysis Minimum Volume
                parmValue = GetWindowInstructionValue_Case582(SourceWindow, AssemblyID, InstructionID)
            Case 581 'Analysis Minimum Mass
                parmValue = GetWindowInstructionValue_Case581(SourceWindow, AssemblyID, InstructionID)
            Case 583 'Analysis Process Factor Total
                parmValue = GetWindowInstructionValue_Case583(SourceWindow, AssemblyID, InstructionID)
            Case 580 'Analysis Minimum Material Creation Quantity
                parmValue = GetWindowInstructionValue_Case580(SourceWindow, AssemblyID, InstructionID)
            Case 44 'Additives Present
                parmValue = GetWindowInstructionValue_Case44(SourceWindow, AssemblyID, InstructionID)
            ' Dependency Value 3 belongs with 486, 487 and 490 above. The title is 485 and the
            ' combined dependencies entry is 484.
            Case 489 'Dependency Value 3
                parmValue = GetWindowInstructionValue_Case489(SourceWindow, AssemblyID, InstructionID)
            Case 960
                parmValue = GetWindowInstructionValue_Case960(SourceWindow, AssemblyID, InstructionID)
            Case 692 'Labeling Requirement Formatted
                parmValue = GetWindowInstructionValue_Case692(SourceWindow, AssemblyID, InstructionID)
            Case 693 'Ribbon Heading
                parmValue = GetWindowInstructionValue_Case693(SourceWindow, AssemblyID, InstructionID)
            Case 587 'Deliverable PE Column
                parmValue = GetWindowInstructionValue_Case587(SourceWindow, AssemblyID, InstructionID)
            Case 995 'Deliverable LaTeX Header
                parmValue = GetWindowInstructionValue_Case995(SourceWindow, AssemblyID, InstructionID)
            Case 996 'Negative Tex Header
                parmValue = GetWindowInstructionValue_Case996(SourceWindow, AssemblyID, InstructionID)
            Case 941 'Witness
                parmValue = GetWindowInstructionValue_Case941(SourceWindow, AssemblyID, InstructionID)
            Case 491 'Delivary
                parmValue = GetWindowInstructionValue_Case491(SourceWindow, AssemblyID, InstructionID)
            Case 543 'Analysis Is Approved
                parmValue = GetWindowInstructionValue_Case543(SourceWindow, AssemblyID, InstructionID)
            Case 652 'Preparation Calibration
                parmValue = GetWindowInstructionValue_Case652(SourceWindow, AssemblyID, InstructionID)
            Case 651
                parmValue = GetWindowInstructionValue_Case651(SourceWindow, AssemblyID, InstructionID)
            Case 658
                parmValue = GetWindowInstructionValue_Case658(SourceWindow, AssemblyID, InstructionID)
            Case 657 'Percent Solid
                parmValue = GetWindowInstructionValue_Case657(SourceWindow, AssemblyID, InstructionID)
            Case 686 'Backup Disk
                parmValue = GetWindowInstructionValue_Case686(SourceWindow, AssemblyID, InstructionID)
            Case 646 'Filtration Date
                parmValue = GetWindowInstructionValue_Case646(SourceWindow, AssemblyID, InstructionID)
            Case 460 'Custom Parameters Number Title
                parmValue = GetWindowInstructionValue_Case460(SourceWindow, AssemblyID, InstructionID)
            Case 461 'Custom Parameters Number Data
                parmValue = GetWindowInstructionValue_Case461(SourceWindow, AssemblyID, InstructionID)
            Case 462 'Custom Parameters Number Paragraph Text
                parmValue = GetWindowInstructionValue_Case462(SourceWindow, AssemblyID, InstructionID)
            Case 1127 'CoverLetter ASTM Chapter Header
                parmValue = GetWindowInstructionValue_Case1127(SourceWindow, AssemblyID, InstructionID)
            Case 1117 'NameAccredation
                parmValue = GetWindowInstructionValue_Case1117(SourceWindow, AssemblyID, InstructionID)
            Case 1116 'Accreditation ASTM Header
                parmValue = GetWindowInstructionValue_Case1116(SourceWindow, AssemblyID, InstructionID)
            Case 1115 'Station ASTM Chapter Header
                parmValue = GetWindowInstructionValue_Case1115(SourceWindow, AssemblyID, InstructionID)
            Case 865 'Bulk Reports Composed Send To
                parmValue = GetWindowInstructionValue_Case865(SourceWindow, AssemblyID, InstructionID)
            Case 662 'CC Composed Client Information
                parmValue = GetWindowInstructionValue_Case662(SourceWindow, AssemblyID, InstructionID)
            Case 429 'Qualitative BDL
                parmValue = GetWindowInstructionValue_Case429(SourceWindow, AssemblyID, InstructionID)
            Case 439 'Sample Type Group Title
                parmValue = GetWindowInstructionValue_Case439(SourceWindow, AssemblyID, InstructionID)
            Case 525 'Respirability Selector
                parmValue = GetWindowInstructionValue_Case525(SourceWindow, AssemblyID, InstructionID)
            Case 113 'Headspace VOC Analysis Reports Composed Header
                parmValue = GetWindowInstructionValue_Case113(SourceWindow, AssemblyID, InstructionID)
            Case 533 'Round Orifice Question
                parmValue = GetWindowInstructionValue_Case533(SourceWindow, AssemblyID, InstructionID)
            Case 534 'Square Orifice Question
                parmValue = GetWindowInstructionValue_Case534(SourceWindow, AssemblyID, InstructionID)
            Case 535 'Flat Orifice Question
                parmValue = GetWindowInstructionValue_Case535(SourceWindow, AssemblyID, InstructionID)
            Case 536 'Channeled Hood Question
                parmValue = GetWindowInstructionValue_Case536(SourceWindow, AssemblyID, InstructionID)
            ' Several Direct entries have a Composed partner: 497 with 971, 498 with 972, 499 with
            ' 973 and 500 with 974. 493 to 496 have none here, and each side of a pair is a
            ' separate lookup.
            Case 497 'Direct DevRelHumidity
                parmValue = GetWindowInstructionValue_Case497(SourceWindow, AssemblyID, InstructionID)
            Case 971 'Composed Direct DevRelHumidity
                parmValue = GetWindowInstructionValue_Case971(SourceWindow, AssemblyID, InstructionID)
            Case 493 'Direct Metal
                parmValue = GetWindowInstructionValue_Case493(SourceWindow, AssemblyID, InstructionID)
            Case 498 'Direct AsbestosVolume
                parmValue = GetWindowInstructionValue_Case498(SourceWindow, AssemblyID, InstructionID)
            Case 972 'Composed Direct AsbestosVolume
                parmValue = GetWindowInstructionValue_Case972(SourceWindow, AssemblyID, InstructionID)
            Case 494 'Direct Unit
                parmValue = GetWindowInstructionValue_Case494(SourceWindow, AssemblyID, InstructionID)
            Case 499 'Direct Filters
                parmValue = GetWindowInstructionValue_Case499(SourceWindow, AssemblyID, InstructionID)
            Case 973 'Composed Direct Filters
                parmValue = GetWindowInstructionValue_Case973(SourceWindow, AssemblyID, InstructionID)
            Case 495 'Direct MMAD
                parmValue = GetWindowInstructionValue_Case495(SourceWindow, AssemblyID, InstructionID)
            Case 500 'Direct BlowFlow
                parmValue = GetWindowInstructionValue_Case500(SourceWindow, AssemblyID, InstructionID)
            Case 974 'Composed Direct BlowFlow
                parmValue = GetWindowInstructionValue_Case974(SourceWindow, AssemblyID, InstructionID)
            Case 496 'Direct GSD
                parmValue = GetWindowInstructionValue_Case496(SourceWindow, AssemblyID, InstructionID)
            Case 659 'Lead Based Paint Required Detection Limits (μg/wipe)
                parmValue = GetWindowInstructionValue_Case659(SourceWindow, AssemblyID, InstructionID)
        End Select

        ' The helper's result is returned as is, with no trimming and no replacement by empty
        ' text. So empty text is certain only for a missing window or an unmatched number.
        ' Whatever a helper returns, including Nothing, reaches the caller unchanged. An exception
        ' thrown by a helper is not caught here either.
        Return parmValue

    End Function

#End Region

End Class
