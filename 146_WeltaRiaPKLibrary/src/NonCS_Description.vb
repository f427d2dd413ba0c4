' Holds the shared fields and the fixed text vocabulary of NonCS_Description, a partial class
' derived from VSAPKLibrary. The vocabulary covers target types, attribute table names and their
' commands, action and condition keys, section names, item keys, display text, default delimiters
' and prefixes, and grille and mull wording. The full description uses four attribute tables
' addressed by indexes 0 to 3, and the partial description uses two addressed by 0 and 1. No
' methods appear here, and every constant is Protected or Private, so the values are reachable
' only from this class and classes derived from it. Option Strict Off allows late binding and
' implicit narrowing conversions throughout this file.
Option Strict Off
Option Explicit On
Imports WeltaRia.PKLibrary.NonCS_Description.Description_DAL


Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Protected, unlike the three Private fields below, so derived classes can read and replace
    ''' this reference directly.
    ''' </summary>
    Protected m_oSourceCommon As MIREVELCommon
    ''' <summary>
    ''' Private with no initializer, so it is Nothing until another part of the partial class
    ''' assigns it.
    ''' </summary>
    Private m_oDescriptionObject As Description
    Private m_oDescriptionSource As DescriptionSource
    ''' <summary>
    ''' Holds one AWindow at a time; it has no initializer, so it is Nothing until assigned.
    ''' </summary>
    Private m_oCurrentWindow As AWindow
    ''' <summary>
    ''' Target type names are mixed case, unlike the all upper-case table commands below, so a
    ''' case-sensitive comparison must use this exact casing.
    ''' </summary>
    Protected Const TARGET_TYPE_WINDOW_QUESTION As String = "WindowQuestion"
    Protected Const TARGET_TYPE_WRAPPING_QUESTION As String = "WrappingQuestion"
    ''' <summary>
    ''' Dimension targets exist at three levels (window, windowset and windowgroup), each with its
    ''' own text.
    ''' </summary>
    Protected Const TARGET_TYPE_WINDOW_DIMENSION As String = "WindowDimension"
    Protected Const TARGET_TYPE_WINDOWSET_DIMENSION As String = "WindowSetDimension"
    Protected Const TARGET_TYPE_WINDOWGROUP_DIMENSION As String = "WindowGroupDimension"
    Protected Const TARGET_TYPE_LAYOUT_QUESTION As String = "LayoutQuestion"
    ''' <summary>
    ''' "GrilleApp" is the same text as ITEM_KEY_GRILLE_APP and GrilleInfoAppKey, so a bare string
    ''' cannot show which of the three it came from.
    ''' </summary>
    Protected Const TARGET_TYPE_GRILLE_APP As String = "GrilleApp"
    Protected Const TARGET_TYPE_GRILLE_PATTERN As String = "GrillePattern"
    Protected Const TARGET_TYPE_GRILLE_APP_QUESTION As String = "GrilleAppQuestion"
    Protected Const TARGET_TYPE_GRILLE_PATTERN_QUESTION As String = "GrillePatternQuestion"
    ''' <summary>
    ''' "MullValue" matches ITEM_KEY_MULL_VALUE character for character.
    ''' </summary>
    Protected Const TARGET_TYPE_MULL_VALUE As String = "MullValue"
    Protected Const TARGET_TYPE_MULL_INFO As String = "MullInfo"
    Protected Const TARGET_TYPE_EXTENSIBLE_MULL_QUESTION As String = "ExtensibleMullQuestion"
    Protected Const TARGET_TYPE_PRODUCT_INFO As String = "ProductInfo"
    ''' <summary>
    ''' This is the longest target name; unlike the others, it names no window, grille, mull or
    ''' product part.
    ''' </summary>
    Protected Const TARGET_TYPE_DESCRIPTION_TEMPLATE_SETTING As String = "DescriptionTemplateSetting"

    Protected Const SWITCH_RULE_DESCRIPTION_DEFAULT_NAME As String = "Line Item Description"

#Region "Attribute Tables"

    'Full
    Protected Const NUM_ATTR_TABLES_FOR_FULL_DESCRIPTION As Integer = 4

    ''' <summary>
    ''' Indexes 0 to 3 fill every slot counted by NUM_ATTR_TABLES_FOR_FULL_DESCRIPTION; a fifth
    ''' table would need the count raised to 5 and index 4.
    ''' </summary>
    Protected Const FULL_DESC_OVERALL_TABLE_INDEX As Integer = 0
    Protected Const FULL_DESC_SECTION_TABLE_INDEX As Integer = 1
    Protected Const FULL_DESC_ITEM_TABLE_INDEX As Integer = 2
    Protected Const FULL_DESC_CONDITION_TABLE_INDEX As Integer = 3

    ''' <summary>
    ''' The names pair with the indexes above: OVERALL 0, GROUP 1, OPTION 2, CONDITION 3. The
    ''' SECTION and ITEM constants carry the texts GROUP and OPTION.
    ''' </summary>
    Protected Const FULL_DESC_OVERALL_TABLE_NAME As String = "OVERALL"
    Protected Const FULL_DESC_SECTION_TABLE_NAME As String = "GROUP"
    Protected Const FULL_DESC_ITEM_TABLE_NAME As String = "OPTION"
    Protected Const FULL_DESC_CONDITION_TABLE_NAME As String = "CONDITION"

#Region "Commands - OVERALL"
    ''' <summary>
    ''' Overall commands are upper case with no spaces or underscores.
    ''' </summary>
    Protected Const TABLE_OVERALL_COMMAND_COPY_DESC_TO As String = "COPYDESCTO"
    Protected Const TABLE_OVERALL_COMMAND_SHOW_HEADER_NAMES As String = "SHOWHEADERNAMES"
    ''' <summary>
    ''' The constant says HEADER_CHARACTERS, but its text is HEADERACCENTCHARACTERS.
    ''' </summary>
    Protected Const TABLE_OVERALL_COMMAND_HEADER_CHARACTERS As String = "HEADERACCENTCHARACTERS"
    ''' <summary>
    ''' Same text as TABLE_SECTION_COMMAND_SHOW_PREFIX_ON_SINGLE_SEGMENT, but it differs from
    ''' TABLE_ACTION_SHOW_PREFIX_ON_SINGLE_SEGMENT, which ends in SEGMENT rather than ENTRY.
    ''' </summary>
    Protected Const TABLE_OVERALL_COMMAND_SHOW_PREFIX_ON_SINGLE_SEGMENT As String = "SHOWPREFIXONSINGLEENTRY"
    Protected Const TABLE_OVERALL_COMMAND_LINE_FEED_COUNT As String = "LINEFEEDCOUNT"
    Protected Const TABLE_OVERALL_COMMAND_ALL_END_LINES As String = "ALLENDLINES"
    ''' <summary>
    ''' "DELIMITER" is also the text of TABLE_ITEM_COMMAND_DELIMITER,
    ''' TABLE_PARTIAL_DESCRIPTION_SETTING_DELIMITER and TABLE_ACTION_DELIMITER, so the text alone
    ''' does not identify the table.
    ''' </summary>
    Protected Const TABLE_OVERALL_COMMAND_SECTION_DELIMITER As String = "DELIMITER"
    ''' <summary>
    ''' All upper case, so a case-sensitive compare treats it as different from the "None" in
    ''' NO_FACING_TEXT and GRILLE_DIVISION_TYPE_NONE_ANSWER.
    ''' </summary>
    Protected Const TABLE_OVERALL_COMMAND_NO_HEADER_CHARACTERS As String = "NONE"
#End Region

#Region "Commands - GROUP"

    Protected Const TABLE_SECTION_COMMAND_SHOW_SECTION As String = "SHOWDESCGROUP"
    ''' <summary>
    ''' The constant says COMBINE, but the text is REMOVEDUPLICATES, as in the partial setting at
    ''' 165. The action table spells the same idea COMBINEDUPLICATESEGMENTS.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_COMBINE_DUPLICATES As String = "REMOVEDUPLICATES"
    ''' <summary>
    ''' SHOWHEADERNAME differs by one trailing letter from the overall command SHOWHEADERNAMES, so a
    ''' prefix match would confuse them.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_SHOW_SECTION_HEADER As String = "SHOWHEADERNAME"
    Protected Const TABLE_SECTION_COMMAND_SECTION_HEADER_DISPLAY As String = "HEADERDISPLAYNAME"
    Protected Const TABLE_SECTION_COMMAND_SHOW_LOCATION_PREFIX As String = "SHOWLOCATIONPREFIX"
    Protected Const TABLE_SECTION_COMMAND_SHOW_PREFIX_ON_SINGLE_SEGMENT As String = "SHOWPREFIXONSINGLEENTRY"
    ''' <summary>
    ''' LOCATIONPREFIX is also the text of TABLE_PARTIAL_DESCRIPTION_SETTING_LOCATION_PREFIX.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_SEGMENT_PREFIX As String = "LOCATIONPREFIX"
    ''' <summary>
    ''' ROUNDVALUES, ROUNDINGTOLERANCE and REPORTASDECIMAL repeat word for word in the item commands
    ''' and the action keys.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_ROUND_VALUES As String = "ROUNDVALUES"
    Protected Const TABLE_SECTION_COMMAND_ROUNDING_TOLERANCE As String = "ROUNDINGTOLERANCE"
    Protected Const TABLE_SECTION_COMMAND_REPORT_AS_DECIMAL As String = "REPORTASDECIMAL"
    Protected Const TABLE_SECTION_COMMAND_ITEM_DELIMITER As String = "ITEMDELIMITER"
    ''' <summary>
    ''' "ORDER" equals TABLE_ACTION_ORDER, while the item table uses ITEMORDER.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_ORDER As String = "ORDER"
    Protected Const TABLE_SECTION_VALUE_ITEM_DELIMITER_SPACE As String = "SPACE"

    ''' <summary>
    ''' Each INCLUDE command is INCLUDE followed by a product or mull word. The overall size uses
    ''' the short form OASIZE, giving INCLUDEOASIZE.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_SERIES As String = "INCLUDESERIES"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_BASE_PRODUCT_TYPE As String = "INCLUDEBASEPRODUCTTYPE"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_TYPE As String = "INCLUDEPRODUCTTYPE"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_SHAPE As String = "INCLUDESHAPE"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_OA_SIZE As String = "INCLUDEOASIZE"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_OPERATION As String = "INCLUDEOPERATION"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_FACING As String = "INCLUDEFACING"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_UNIT_TYPE As String = "INCLUDEUNITTYPE"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_CONFIG As String = "INCLUDEPRODUCTCONFIGURATION"
    ''' <summary>
    ''' The DISPLAY commands pair with INCLUDE commands for series, shape, product type, facing,
    ''' unit type and configuration. Overall size has no DISPLAY command; its separator command is
    ''' DIMENSIONSEPARATOR.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_SERIES_DISPLAY As String = "SERIESDISPLAY"
    Protected Const TABLE_SECTION_COMMAND_SHAPE_DISPLAY As String = "SHAPEDISPLAY"
    Protected Const TABLE_SECTION_COMMAND_PRODUCT_TYPE_DISPLAY As String = "PRODUCTTYPEDISPLAY"
    Protected Const TABLE_SECTION_COMMAND_FACING_DISPLAY As String = "FACINGDISPLAY"
    Protected Const TABLE_SECTION_COMMAND_UNIT_TYPE_DISPLAY As String = "UNITTYPEDISPLAY"
    Protected Const TABLE_SECTION_COMMAND_PRODUCT_CONFIG_DISPLAY As String = "PRODUCTCONFIGURATIONDISPLAY"
    ''' <summary>
    ''' The text is USEFIRSTPRODUCTTYPEALWAYS, which reads differently from the constant name.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_ALWAYS_USE_PRODUCT_TYPE As String = "USEFIRSTPRODUCTTYPEALWAYS"
    Protected Const TABLE_SECTION_COMMAND_USE_PRODUCT_TYPE_ON_ONE_WIDE As String = "USEPRODUCTTYPEONEWIDE"
    Protected Const TABLE_SECTION_COMMAND_OPERATION_DISPLAY As String = "OPERATIONDISPLAY"
    Protected Const TABLE_SECTION_COMMAND_OPERATION_DELIMITER As String = "OPERATIONDELIMITER"
    Protected Const TABLE_SECTION_COMMAND_OVERALL_SIZE_DELIMITER As String = "DIMENSIONSEPARATOR"
    ''' <summary>
    ''' The constant says DISPLAY, but the text is MULLVALUETYPE.
    ''' </summary>
    Protected Const TABLE_SECTION_COMMAND_MULL_VALUE_DISPLAY As String = "MULLVALUETYPE"
    Protected Const TABLE_SECTION_COMMAND_VALUE_MULL_ANSWER As String = "MULLANSWER"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_MULL_OPTION As String = "INCLUDEMULLOPTION"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_MULL_ORIENTATION As String = "INCLUDEMULLORIENTATION"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_MULL_SIZE As String = "INCLUDEMULLSIZE"
    Protected Const TABLE_SECTION_COMMAND_INCLUDE_MULL_TYPE As String = "INCLUDEMULLTYPE"

#End Region

#Region "Commands - OPTION"

    ''' <summary>
    ''' DISPLAYFORMAT and the three DIMENSION texts are also used as partial description settings at
    ''' 166 to 169.
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_DISPLAY_FORMAT As String = "DISPLAYFORMAT"
    Protected Const TABLE_ITEM_COMMAND_DIMENSION_NAME As String = "DIMENSIONNAME"
    Protected Const TABLE_ITEM_COMMAND_DIMENSION_ANSWER_DISPLAY As String = "DIMENSIONANSWERDISPLAY"
    Protected Const TABLE_ITEM_COMMAND_DIMENSION_ANSWER_NAME As String = "DIMENSIONANSWERNAME"

    ''' <summary>
    ''' QUESTIONANSWERDISPLAY has no underscores, while the partial setting at 170 is
    ''' QUESTION_ANSWER_DISPLAY, so the two never match each other.
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_QUESTION_NAME As String = "QUESTIONNAME"
    Protected Const TABLE_ITEM_COMMAND_QUESTION_ANSWER_NAME As String = "QUESTIONANSWERNAME"
    Protected Const TABLE_ITEM_COMMAND_QUESTION_ANSWER_DISPLAY As String = "QUESTIONANSWERDISPLAY"
    Protected Const TABLE_ITEM_COMMAND_QUESTION_PREFIX As String = "QUESTIONPREFIX"
    Protected Const TABLE_ITEM_COMMAND_QUESTION_ANSWER_PREFIX As String = "QUESTIONANSWERPREFIX"
    Protected Const TABLE_ITEM_COMMAND_QUESTION_SUFFIX As String = "QUESTIONSUFFIX"
    Protected Const TABLE_ITEM_COMMAND_QUESTION_ANSWER_SUFFIX As String = "QUESTIONANSWERSUFFIX"
    ''' <summary>
    ''' IGNOREBLANKANSWERS and IGNOREQUESTIONVISIBILITY begin with the same IGNORE word, so only a
    ''' full comparison separates them.
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_IGNORE_BLANK_ANSWERS As String = "IGNOREBLANKANSWERS"
    Protected Const TABLE_ITEM_COMMAND_IGNORE_QUESTION_VISIBILITY As String = "IGNOREQUESTIONVISIBILITY"
    ''' <summary>
    ''' ENDSLINE is also the text of TABLE_PARTIAL_DESCRIPTION_SETTING_END_LINE, but it differs from
    ''' TABLE_ACTION_END_OF_LINE (ENDOFLINE).
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_ENDS_LINE As String = "ENDSLINE"

    Protected Const TABLE_ITEM_COMMAND_ROUND_VALUES As String = "ROUNDVALUES"
    Protected Const TABLE_ITEM_COMMAND_REPORT_AS_DECIMAL As String = "REPORTASDECIMAL"
    Protected Const TABLE_ITEM_COMMAND_ROUNDING_TOLERANCE As String = "ROUNDINGTOLERANCE"

    Protected Const TABLE_ITEM_COMMAND_GRILLE_APP_NAME As String = "GRILLEAPPNAME"
    Protected Const TABLE_ITEM_COMMAND_GRILLE_PATTERN_NAME As String = "GRILLEPATTERNNAME"

    ''' <summary>
    ''' MULLTYPES is plural, while TABLE_CONDITION_CHECK_TYPE_MULL_TYPE is MULLTYPE.
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_MULL_TYPES As String = "MULLTYPES"
    Protected Const TABLE_ITEM_COMMAND_MULL_ANSWER_NAME As String = "MULLANSWERNAME"
    Protected Const TABLE_ITEM_COMMAND_MULL_OPTION_DISPLAY As String = "MULLOPTIONDISPLAY"

    ''' <summary>
    ''' These follow the action keys with an ITEM prefix, e.g. ITEMKEYDISPLAY versus KEYDISPLAY.
    ''' ITEMPREFIX and ITEMSUFFIX are identical in both sets.
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_ITEM_KEY_DISPLAY As String = "ITEMKEYDISPLAY"
    Protected Const TABLE_ITEM_COMMAND_ITEM_VISIBLE As String = "ITEMVISIBLE"
    Protected Const TABLE_ITEM_COMMAND_ITEM_VALUE_DISPLAY As String = "ITEMVALUEDISPLAY"
    Protected Const TABLE_ITEM_COMMAND_ITEM_KEY_AND_VALUE_DISPLAY As String = "ITEMKEYVALUEDISPLAY"
    Protected Const TABLE_ITEM_COMMAND_ITEM_KEY_PREFIX As String = "ITEMKEYPREFIX"
    Protected Const TABLE_ITEM_COMMAND_ITEM_KEY_SUFFIX As String = "ITEMKEYSUFFIX"
    Protected Const TABLE_ITEM_COMMAND_ITEM_VALUE_PREFIX As String = "ITEMVALUEPREFIX"
    Protected Const TABLE_ITEM_COMMAND_ITEM_VALUE_SUFFIX As String = "ITEMVALUESUFFIX"
    Protected Const TABLE_ITEM_COMMAND_ITEM_PREFIX As String = "ITEMPREFIX"
    Protected Const TABLE_ITEM_COMMAND_ITEM_SUFFIX As String = "ITEMSUFFIX"
    ''' <summary>
    ''' Fourth constant with the text DELIMITER; see the overall command of the same value.
    ''' </summary>
    Protected Const TABLE_ITEM_COMMAND_DELIMITER As String = "DELIMITER"
    Protected Const TABLE_ITEM_COMMAND_ITEM_ORDER As String = "ITEMORDER"
#End Region

#Region "Commands - COMMAND"

    ''' <summary>
    ''' Static text is STATICTEXT in the full description but HEADER in the partial description.
    ''' </summary>
    Protected Const FULL_DESCRIPTION_STATIC_TEXT_COMMAND As String = "STATICTEXT"

#End Region

#End Region

    ''' <summary>
    ''' The partial description uses only an overall table and a condition table.
    ''' </summary>
    Protected Const NUM_ATTR_TABLES_FOR_PARTIAL_DESCRIPTION As Integer = 2

    ''' <summary>
    ''' The overall index is 0 in both sets, but the condition index is 1 here and 3 for the full
    ''' description, so the two sets of indexes are not interchangeable.
    ''' </summary>
    Protected Const PARTIAL_DESC_OVERALL_TABLE_INDEX As Integer = 0
    Protected Const PARTIAL_DESC_CONDITION_TABLE_INDEX As Integer = 1

#Region "Partial Description Tables"
    'top header - setting
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_DELIMITER As String = "DELIMITER"
    ''' <summary>
    ''' Partial settings reuse several full description texts: ALLENDLINES, LOCATIONPREFIX,
    ''' REMOVEDUPLICATES, DISPLAYFORMAT, the DIMENSION names, QUESTIONNAME, QUESTIONANSWERNAME and
    ''' ENDSLINE.
    ''' </summary>
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_ALL_END_LINES As String = "ALLENDLINES"
    ''' <summary>
    ''' LINELIMIT has no counterpart among the full description commands in this file.
    ''' </summary>
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_LINE_LIMIT As String = "LINELIMIT"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_LOCATION_PREFIX As String = "LOCATIONPREFIX"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_COMBINE_DUPLICATES As String = "REMOVEDUPLICATES"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_DISPLAY_FORMAT As String = "DISPLAYFORMAT"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_DIMENSION_ANSWER_DISPLAY As String = "DIMENSIONANSWERDISPLAY"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_DIMENSION_NAME As String = "DIMENSIONNAME"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_DIMENSION_ANSWER_NAME As String = "DIMENSIONANSWERNAME"
    ''' <summary>
    ''' Underscored spelling; see the item command QUESTIONANSWERDISPLAY.
    ''' </summary>
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_QUESTION_ANSWER_DISPLAY As String = "QUESTION_ANSWER_DISPLAY"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_QUESTION_NAME As String = "QUESTIONNAME"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_QUESTION_ANSWER_NAME As String = "QUESTIONANSWERNAME"
    Protected Const TABLE_PARTIAL_DESCRIPTION_SETTING_END_LINE As String = "ENDSLINE"

    Protected Const PARTIAL_DESCRIPTION_COMMAND_NEW_LINE As String = "NEWLINE"
    ''' <summary>
    ''' "HEADER" matches the text-only section prefix at 258 except for case.
    ''' </summary>
    Protected Const PARTIAL_DESCRIPTION_STATIC_TEXT_COMMAND As String = "HEADER"
    ''' <summary>
    ''' SHOW is a prefix of SHOW_IF_VISIBLE, so a StartsWith or Contains test for SHOW also accepts
    ''' the longer value. An equality test keeps them apart.
    ''' </summary>
    Protected Const PARTIAL_DESCRIPTION_SHOW_ITEM As String = "SHOW"
    Protected Const PARTIAL_DESCRIPTION_HIDE_ITEM As String = "HIDE"
    Protected Const PARTIAL_DESCRIPTION_SHOW_ITEM_IF_VISIBLE As String = "SHOW_IF_VISIBLE"
    ''' <summary>
    ''' Both token replacement names share the TOKEN_REPLACEMENT_ stem and differ only in the last
    ''' word.
    ''' </summary>
    Protected Const PARTIAL_DESCRIPTION_TOKEN_REPLACEMENT_OPERATION As String = "TOKEN_REPLACEMENT_OPERATION"
    Protected Const PARTIAL_DESCRIPTION_TOKEN_REPLACEMENT_DIMENSION As String = "TOKEN_REPLACEMENT_DIMENSION"

    ''' <summary>
    ''' SECTION_DELIMITER is distinct from the plain DELIMITER setting at 161.
    ''' </summary>
    Protected Const TABLE_PARTIAL_DESCRIPTION_SECTION_DELIMITER As String = "SECTION_DELIMITER"

    Protected Const PARTIAL_DESCRIPTION_USE_VISUAL_INDICATOR As String = "USEVISUALINDICATOR"

#End Region

#Region "Description Action Tables"

    ''' <summary>
    ''' Action keys are upper case; each one is joined into TABLE_ACTION_ALL_TABLE_ACTIONS below.
    ''' </summary>
    Protected Const TABLE_ACTION_VISIBLE As String = "VISIBLE"
    Protected Const TABLE_ACTION_KEY_DISPLAY As String = "KEYDISPLAY"
    Protected Const TABLE_ACTION_VALUE_DISPLAY As String = "VALUEDISPLAY"
    Protected Const TABLE_ACTION_KEY_VALUE_DISPLAY As String = "KEYVALUEDISPLAY"
    Protected Const TABLE_ACTION_ORDER As String = "ORDER"
    Protected Const TABLE_ACTION_KEY_PREFIX As String = "KEYPREFIX"
    Protected Const TABLE_ACTION_KEY_SUFFIX As String = "KEYSUFFIX"
    Protected Const TABLE_ACTION_VALUE_PREFIX As String = "VALUEPREFIX"
    Protected Const TABLE_ACTION_VALUE_SUFFIX As String = "VALUESUFFIX"
    Protected Const TABLE_ACTION_ITEM_PREFIX As String = "ITEMPREFIX"
    Protected Const TABLE_ACTION_ITEM_SUFFIX As String = "ITEMSUFFIX"
    Protected Const TABLE_ACTION_DISPLAY_TYPE As String = "DISPLAYTYPE"
    ''' <summary>
    ''' CUSTOMACTION parallels the condition type CUSTOMCONDITION.
    ''' </summary>
    Protected Const TABLE_ACTION_CUSTOM_ACTION As String = "CUSTOMACTION"
    Protected Const TABLE_ACTION_HEADER_VISIBLE As String = "HEADERVISIBLE"
    Protected Const TABLE_ACTION_HEADER_TEXT As String = "HEADERTEXT"
    Protected Const TABLE_ACTION_HEADER_CHARACTERS As String = "HEADERCHARACTERS"

    Protected Const TABLE_ACTION_COMBINE_DUPLICATE_SEGMENTS As String = "COMBINEDUPLICATESEGMENTS"
    Protected Const TABLE_ACTION_SHOW_PREFIX_ON_SINGLE_SEGMENT As String = "SHOWPREFIXONSINGLESEGMENT"
    Protected Const TABLE_ACTION_LINE_FEEDS_BETWEEN_SEGMENTS As String = "LINEFEEDSBETWEENSEGMENTS"
    Protected Const TABLE_ACTION_SEGMENT_PREFIX As String = "SEGMENTPREFIX"
    ''' <summary>
    ''' MODIFYPREFIXTEXT sits among the segment keys.
    ''' </summary>
    Protected Const TABLE_ACTION_MODIFY_PREFIX_TEXT As String = "MODIFYPREFIXTEXT"
    Protected Const TABLE_ACTION_TOKEN_REPLACEMENT As String = "TOKENREPLACEMENT"
    Protected Const TABLE_ACTION_DELIMITER As String = "DELIMITER"
    Protected Const TABLE_ACTION_END_OF_LINE As String = "ENDOFLINE"

    Protected Const TABLE_ACTION_SHOW_BLANK_VALUE As String = "SHOWBLANKVALUE"
    Protected Const TABLE_ACTION_REPORT_AS_DECIMAL As String = "REPORTASDECIMAL"
    Protected Const TABLE_ACTION_ROUND_VALUES As String = "ROUNDVALUES"
    Protected Const TABLE_ACTION_ROUNDING_TOLERANCE As String = "ROUNDINGTOLERANCE"
    Protected Const TABLE_ACTION_CONVERT_PARSABLE_TO_FRACTION As String = "CONVERTPARSABLEITEMTOFRACTION"
    ''' <summary>
    ''' Comma-joined action keys with a comma at each end, so searching for a key wrapped in commas
    ''' matches whole entries only. For example, ",VALUEDISPLAY," is not found inside
    ''' ",KEYVALUEDISPLAY,", and ",VISIBLE," is not found inside ",HEADERVISIBLE,".
    ''' </summary>
    Protected Const TABLE_ACTION_ALL_TABLE_ACTIONS As String = "," & TABLE_ACTION_CUSTOM_ACTION & "," & TABLE_ACTION_DISPLAY_TYPE & "," & TABLE_ACTION_ITEM_PREFIX & "," & TABLE_ACTION_ITEM_SUFFIX & "," & TABLE_ACTION_KEY_PREFIX & "," & TABLE_ACTION_KEY_SUFFIX & "," & TABLE_ACTION_KEY_VALUE_DISPLAY & "," & TABLE_ACTION_KEY_DISPLAY & "," & TABLE_ACTION_VALUE_DISPLAY & "," & TABLE_ACTION_ORDER & "," & TABLE_ACTION_VALUE_PREFIX & "," & TABLE_ACTION_VALUE_SUFFIX & "," & TABLE_ACTION_VISIBLE & "," & TABLE_ACTION_HEADER_VISIBLE & "," & TABLE_ACTION_HEADER_TEXT & "," & TABLE_ACTION_HEADER_CHARACTERS & "," & TABLE_ACTION_COMBINE_DUPLICATE_SEGMENTS & "," & TABLE_ACTION_SHOW_PREFIX_ON_SINGLE_SEGMENT & "," & TABLE_ACTION_LINE_FEEDS_BETWEEN_SEGMENTS & ", " & TABLE_ACTION_SEGMENT_PREFIX & "," & TABLE_ACTION_TOKEN_REPLACEMENT & "," & TABLE_ACTION_DELIMITER & "," & TABLE_ACTION_END_OF_LINE & "," & TABLE_ACTION_SHOW_BLANK_VALUE & "," & TABLE_ACTION_REPORT_AS_DECIMAL & "," & TABLE_ACTION_ROUND_VALUES & "," & TABLE_ACTION_ROUNDING_TOLERANCE & "," & TABLE_ACTION_CONVERT_PARSABLE_TO_FRACTION & ","

    ''' <summary>
    ''' The display formats are upper-case phrases that contain spaces, unlike the command texts.
    ''' </summary>
    Protected Const DISPLAY_FORMAT_KEY_AND_VALUE As String = "NAME AND ANSWER"
    Protected Const DISPLAY_FORMAT_KEY_ONLY As String = "NAME ONLY"
    Protected Const DISPLAY_FORMAT_VALUE_ONLY As String = "ANSWER ONLY"

#End Region

#Region "Description Condition Tables"

    ''' <summary>
    ''' Condition types name the part being checked; the WINDOW, WINDOWSET and GRILLE variants carry
    ''' their level in the text.
    ''' </summary>
    Protected Const TABLE_CONDITION_TYPE_WINDOW_PRODUCT_INFO As String = "WINDOWPRODUCTINFO"
    Protected Const TABLE_CONDITION_TYPE_WINDOW_QUESTION_INFO As String = "WINDOWQUESTIONINFO"
    Protected Const TABLE_CONDITION_TYPE_WINDOW_DIMENSION_INFO As String = "WINDOWDIMENSIONINFO"
    Protected Const TABLE_CONDITION_TYPE_GRILLE_INFO As String = "GRILLEINFO"
    Protected Const TABLE_CONDITION_TYPE_WINDOWSET_PRODUCT_INFO As String = "WINDOWSETPRODUCTINFO"
    Protected Const TABLE_CONDITION_TYPE_WINDOWSET_DIMENSION_INFO As String = "WINDOWSETDIMENSIONINFO"
    Protected Const TABLE_CONDITION_TYPE_WRAPPING_QUESTION_INFO As String = "WRAPPINGQUESTIONINFO"
    Protected Const TABLE_CONDITION_TYPE_GRILLE_QUESTION As String = "GRILLEQUESTION"
    Protected Const TABLE_CONDITION_TYPE_MULL_INFO As String = "MULLINFO"
    ''' <summary>
    ''' CUSTOMCONDITION parallels TABLE_ACTION_CUSTOM_ACTION.
    ''' </summary>
    Protected Const TABLE_CONDITION_TYPE_CUSTOM_CONDITION As String = "CUSTOMCONDITION"

    ''' <summary>
    ''' GRILLEAPP is a prefix of GRILLEAPPQUESTION, so only an exact comparison tells the two check
    ''' types apart.
    ''' </summary>
    Protected Const TABLE_CONDITION_CHECK_TYPE_GRILLE_APP As String = "GRILLEAPP"
    Protected Const TABLE_CONDITION_CHECK_TYPE_GRILLE_PATTERN As String = "GRILLEPATTERN"
    Protected Const TABLE_CONDITION_CHECK_TYPE_GRILLE_APP_QUESTION As String = "GRILLEAPPQUESTION"
    ''' <summary>
    ''' MULLTYPE is singular, while the item command at 128 is MULLTYPES.
    ''' </summary>
    Protected Const TABLE_CONDITION_CHECK_TYPE_MULL_TYPE As String = "MULLTYPE"
    Protected Const TABLE_CONDITION_CHECK_TYPE_MULL_OPTION As String = "MULLOPTION"
    Protected Const TABLE_CONDITION_CHECK_TYPE_MULL_VALUE As String = "MULLVALUE"
    Protected Const TABLE_CONDITION_CHECK_TYPE_MULL_QUESTION As String = "MULLQUESTION"
    Protected Const TABLE_CONDITION_CHECK_TYPE_MULL_ORIENTATION As String = "MULLORIENTATION"

#End Region

    ''' <summary>
    ''' Three asterisks, used as default section header characters.
    ''' </summary>
    Protected Const SECTION_HEADER_CHARS_DEFAULT As String = "***"
    ''' <summary>
    ''' The trailing space means that appending a name X gives "Wrapping - X" with no extra padding.
    ''' </summary>
    Protected Const WRAPPING_SECTION_NAME_PREFIX As String = "Wrapping - "
    ''' <summary>
    ''' Mixed-case "Include", unlike the upper-case INCLUDE commands.
    ''' </summary>
    Protected Const PRODUCT_SECTION_INCLUDE_COMMAND As String = "Include"
    ''' <summary>
    ''' The full prefix is the text-only value at 258 followed by " - ".
    ''' </summary>
    Protected Const PARTIAL_DESCRIPTION_STATIC_TEXT_SECTION_PREFIX As String = "Header - "
    Protected Const PARTIAL_DESCRIPTION_STATIC_TEXT_SECTION_PREFIX_TEXT_ONLY As String = "Header"

#Region "Partial Description VSA Defaults"

    ' *** !!! BELOW CONSTS TIE INTO BUILT-IN ARBITRARY DESCRIPTION SECTIONS IN VSA, SO CHANGE AT YOUR OWN RISK !!! ***
    Protected Const PRODUCT_SECTION_NAME As String = "Product"
    ''' <summary>
    ''' The plain window section is just "Dimensions", with no level word, unlike the windowgroup
    ''' and windowset names.
    ''' </summary>
    Protected Const WINDOWGROUP_DIMENSIONS_SECTION_NAME As String = "WindowGroup Dimensions"
    Protected Const WINDOWSET_DIMENSIONS_SECTION_NAME As String = "Windowset Dimensions"
    Protected Const WINDOW_DIMENSIONS_SECTION_NAME As String = "Dimensions"
    Protected Const LAYOUT_QUESTIONS_SECTION_NAME As String = "Layout Questions"
    ''' <summary>
    ''' "Mulls", "Grilles" and "Other Info" are the parent names that the partial sub-section names
    ''' below build on.
    ''' </summary>
    Protected Const MULL_SECTION_NAME As String = "Mulls"
    Protected Const GRILLE_SECTION_NAME As String = "Grilles"
    Protected Const OTHER_INFO_SECTION_NAME As String = "Other Info"

    'In the partial description, the hidden Product section is renamed to give users control over each question in product.
    'This is consistent with Description Engine design.
    Protected Const PARTIAL_DESC_PRODUCT_SERIES_SECTION_NAME As String = "Product - Series"
    ''' <summary>
    ''' Each name is a parent section, then " - ", then an ITEM_KEY_ value. For example,
    ''' PRODUCT_SECTION_NAME, " - " and ITEM_KEY_SHAPE give "Product - Shape".
    ''' </summary>
    Protected Const PARTIAL_DESC_PRODUCT_PRODUCT_TYPE_SECTION_NAME As String = "Product - ProductType"
    Protected Const PARTIAL_DESC_PRODUCT_BASE_TYPE_SECTION_NAME As String = "Product - BaseType"
    Protected Const PARTIAL_DESC_PRODUCT_SHAPE_SECTION_NAME As String = "Product - Shape"
    Protected Const PARTIAL_DESC_PRODUCT_UNIT_TYPE_SECTION_NAME As String = "Product - UnitType"
    Protected Const PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME As String = "Product - Operation"
    Protected Const PARTIAL_DESC_PRODUCT_OVERALL_SIZE_SECTION_NAME As String = "Product - OverallSize"
    Protected Const PARTIAL_DESC_PRODUCT_FACING_SECTION_NAME As String = "Product - Facing"
    Protected Const PARTIAL_DESC_PRODUCT_PRODUCT_CONFIG_SECTION_NAME As String = "Product - ProductConfiguration"

    ''' <summary>
    ''' MULL_SECTION_NAME joined with the mull ITEM_KEY_ values, e.g. "Mulls - MullSize".
    ''' </summary>
    Protected Const PARTIAL_DESC_MULLS_MULL_TYPE_SECTION_NAME As String = "Mulls - MullType"
    Protected Const PARTIAL_DESC_MULLS_MULL_ORIENTATION_SECTION_NAME As String = "Mulls - MullOrientation"
    Protected Const PARTIAL_DESC_MULLS_MULL_OPTION_SECTION_NAME As String = "Mulls - MullOption"
    Protected Const PARTIAL_DESC_MULLS_MULL_VALUE_SECTION_NAME As String = "Mulls - MullValue"
    Protected Const PARTIAL_DESC_MULLS_MULL_SIZE_SECTION_NAME As String = "Mulls - MullSize"
    ''' <summary>
    ''' GRILLE_SECTION_NAME joined with the grille ITEM_KEY_ values.
    ''' </summary>
    Protected Const PARTIAL_DESC_GRILLES_GRILLE_APP_SECTION_NAME As String = "Grilles - GrilleApp"
    Protected Const PARTIAL_DESC_GRILLES_GRILLE_PATTERN_SECTION_NAME As String = "Grilles - GrillePattern"
    Protected Const PARTIAL_DESC_GRILLES_GRILLE_LAYOUT_SECTION_NAME As String = "Grilles - GrilleLayout"

    ''' <summary>
    ''' OTHER_INFO_SECTION_NAME joined with the room location and special order keys.
    ''' </summary>
    Protected Const PARTIAL_DESC_ROOM_LOCATION_SECTION_NAME As String = "Other Info - RoomLocation"
    Protected Const PARTIAL_DESC_SPECIAL_ORDER_SECTION_NAME As String = "Other Info - SpecialOrder"
    Protected Const PARTIAL_DESC_SPECIAL_ORDER_COMMENT_SECTION_NAME As String = "Other Info - SpecialOrderComment"

    ''' <summary>
    ''' The text is the Product section joined to the RoomLocation key, so it shares its suffix with
    ''' PARTIAL_DESC_ROOM_LOCATION_SECTION_NAME under a different parent.
    ''' </summary>
    Protected Const PARTIAL_DESC_WINDOWSET_NAME_SECTION_NAME As String = "Product - RoomLocation"

#End Region

#Region "Default Descriptions table values"

    ''' <summary>
    ''' Segment prefixes are single capitalized words; "Unit" is the fallback.
    ''' </summary>
    Protected Const SEGMENT_PREFIX_DEFAULT As String = "Unit"
    Protected Const SEGMENT_PREFIX_GLASS As String = "Glass"
    Protected Const SEGMENT_PREFIX_WINDOWSET As String = "Windowset"
    Protected Const SEGMENT_PREFIX_WRAPPING As String = "Wrapping"
    Protected Const SEGMENT_PREFIX_MULL As String = "Mull"
    ''' <summary>
    ''' A bare comma with no trailing space.
    ''' </summary>
    Protected Const ITEM_DELIMITER_DEFAULT As String = ","

    'Section/Itemization Settings Engine-specific Keys
    Protected Const ITEM_KEY_SERIES As String = "Series"
    ''' <summary>
    ''' These keys are the suffixes of the partial section names above, so renaming a key no longer
    ''' lines it up with its section text.
    ''' </summary>
    Protected Const ITEM_KEY_PRODUCT_TYPE As String = "ProductType"
    Protected Const ITEM_KEY_SHAPE As String = "Shape"
    Protected Const ITEM_KEY_BASE_TYPE As String = "BaseType"
    Protected Const ITEM_KEY_UNIT_TYPE As String = "UnitType"
    Protected Const ITEM_KEY_OPERATION As String = "Operation"
    Protected Const ITEM_KEY_OVERALL_SIZE As String = "OverallSize"
    Protected Const ITEM_KEY_FACING As String = "Facing"
    Protected Const ITEM_KEY_PRODUCT_CONFIG As String = "ProductConfiguration"
    Protected Const ITEM_KEY_MULL_TYPE As String = "MullType"
    Protected Const ITEM_KEY_MULL_ORIENTATION As String = "MullOrientation"
    Protected Const ITEM_KEY_MULL_OPTION As String = "MullOption"
    Protected Const ITEM_KEY_MULL_VALUE As String = "MullValue"
    Protected Const ITEM_KEY_MULL_SIZE As String = "MullSize"
    Protected Const ITEM_KEY_GRILLE_APP As String = "GrilleApp"
    Protected Const ITEM_KEY_GRILLE_PATTERN As String = "GrillePattern"
    Protected Const ITEM_KEY_GRILLE_LAYOUT As String = "GrilleLayout"
    Protected Const ITEM_KEY_ROOM_LOCATION As String = "RoomLocation"
    Protected Const ITEM_KEY_SPECIAL_ORDER As String = "SpecialOrder"
    Protected Const ITEM_KEY_SPECIAL_ORDER_COMMENT As String = "SpecialOrderComment"
    Protected Const ITEM_KEY_WINDOWSET_NAME As String = "WindowsetName"            'In the partial description, WindowsetName is in Product Section.

    'Item Display values
    Protected Const ITEM_DISPLAY_SERIES As String = "Series"
    ''' <summary>
    ''' Display texts are the item keys with spaces between words, e.g. ProductType becomes "Product
    ''' Type". RoomLocation, SpecialOrder, SpecialOrderComment and WindowsetName have no display
    ''' text here.
    ''' </summary>
    Protected Const ITEM_DISPLAY_PRODUCT_TYPE As String = "Product Type"
    Protected Const ITEM_DISPLAY_SHAPE As String = "Shape"
    Protected Const ITEM_DISPLAY_BASE_TYPE As String = "Base Type"
    Protected Const ITEM_DISPLAY_UNIT_TYPE As String = "Unit Type"
    Protected Const ITEM_DISPLAY_OPERATION As String = "Operation"
    Protected Const ITEM_DISPLAY_OVERALL_SIZE As String = "Overall Size"
    Protected Const ITEM_DISPLAY_FACING As String = "Facing"
    Protected Const ITEM_DISPLAY_PRODUCT_CONFIG As String = "Product Configuration"
    Protected Const ITEM_DISPLAY_MULL_TYPE As String = "Mull Type"
    Protected Const ITEM_DISPLAY_MULL_ORIENTATION As String = "Mull Orientation"
    Protected Const ITEM_DISPLAY_MULL_OPTION As String = "Mull Option"
    Protected Const ITEM_DISPLAY_MULL_VALUE As String = "Mull Value"
    Protected Const ITEM_DISPLAY_MULL_SIZE As String = "Mull Size"
    Protected Const ITEM_DISPLAY_GRILLE_APP As String = "Grille App"
    Protected Const ITEM_DISPLAY_GRILLE_PATTERN As String = "Grille Pattern"
    Protected Const ITEM_DISPLAY_GRILLE_LAYOUT As String = "Grille Layout"

    'Other defaultish values 
    Protected Const FULL_DESC_UNIT_TYPE_ANSWER_TO_EXCLUDE As String = "Complete"
    ''' <summary>
    ''' The spaces are part of the delimiter, so a key Series and a value X join as "Series = X".
    ''' </summary>
    Protected Const KEY_VALUE_DELIMITER As String = " = "
    Protected Const NO_FACING_TEXT As String = "None"
    ''' <summary>
    ''' Stored as the nearest single-precision value, which is not exactly 0.0001.
    ''' </summary>
    Protected Const ROUNDING_TOLERANCE_DEFAULT As Single = 0.0001

    ' Grilles
    Protected Const GRILLE_DIVISION_TYPE_QUESTION_NAME As String = "Grille Division Type"
    ''' <summary>
    ''' "None" is also the text of NO_FACING_TEXT.
    ''' </summary>
    Protected Const GRILLE_DIVISION_TYPE_NONE_ANSWER As String = "None"
    ''' <summary>
    ''' Grille question names are mixed case with spaces, so they must match question names exactly.
    ''' </summary>
    Protected Const GRILLE_QUESTION_NUMBER_WIDE As String = "Number Wide"
    Protected Const GRILLE_QUESTION_NUMBER_HIGH As String = "Number High"
    Protected Const GRILLE_QUESTION_VERTICAL_BARS As String = "Vertical Bars"
    Protected Const GRILLE_QUESTION_HORIZONTAL_BARS As String = "Horizontal Bars"
    ''' <summary>
    ''' Vertical bar answers are Left, Right and Center, and horizontal ones are Top, Bottom and
    ''' Center. Both Center constants hold identical text.
    ''' </summary>
    Protected Const GRILLE_QUESTION_VERT_BARS_LEFT_BARS As String = "Left"
    Protected Const GRILLE_QUESTION_VERT_BARS_RIGHT_BARS As String = "Right"
    Protected Const GRILLE_QUESTION_VERT_BARS_CENTER_BARS As String = "Center"
    Protected Const GRILLE_QUESTION_HORZ_BARS_TOP_BARS As String = "Top"
    Protected Const GRILLE_QUESTION_HORZ_BARS_BOTTOM_BARS As String = "Bottom"
    Protected Const GRILLE_QUESTION_HORZ_BARS_CENTER_BARS As String = "Center"
    Protected Const GRILLE_QUESTION_NUMBER_OF_RADIUS_BARS As String = "Number of Radius Bars"
    Protected Const GRILLE_QUESTION_HUB_TYPE As String = "Hub Type"
    Protected Const GRILLE_QUESTION_NUMBER_OF_SPOKES As String = "Number of Spokes"
    Protected Const GRILLE_QUESTION_SPOKE_CONFIGURATION As String = "Spoke Configuration"

    ''' <summary>
    ''' Single-letter layout codes.
    ''' </summary>
    Protected Const GRILLE_LAYOUT_WIDE As String = "W"
    Protected Const GRILLE_LAYOUT_HIGH As String = "H"
    Protected Const GRILLE_LAYOUT_LEFT As String = "L"
    Protected Const GRILLE_LAYOUT_RIGHT As String = "R"
    Protected Const GRILLE_LAYOUT_CENTER As String = "C"
    Protected Const GRILLE_LAYOUT_TOP As String = "T"
    Protected Const GRILLE_LAYOUT_BOTTOM As String = "B"
    ''' <summary>
    ''' Same letter as GRILLE_LAYOUT_RIGHT, so a lone "R" cannot show which of the two it stands
    ''' for.
    ''' </summary>
    Protected Const GRILLE_LAYOUT_RADIUS As String = "R"
    Protected Const GRILLE_LAYOUT_SPOKES As String = "S"

    Protected Const GRILLE_SUNBURST_PATTERN_NAME As String = "Sunburst"
    Protected Const GRILLE_DOUBLE_SUNBURST_PATTERN_NAME As String = "Double Sunburst"
    ''' <summary>
    ''' Declared Single although the count is a whole number.
    ''' </summary>
    Protected Const GRILLE_DOUBLE_SUNBURST_RADIUS_BAR_COUNT As Single = 2
    ''' <summary>
    ''' Leading and trailing spaces let it sit between two words unpadded.
    ''' </summary>
    Protected Const GRILLE_HUB_TYPE_CONJUNCTION As String = " with "
    Protected Const GRILLE_NORMAL_SPOKE_CONFIG_NAME As String = "Normal"

    ' Mulls
    Protected Const MULL_THICKNESS_SUFFIX As String = Chr(34) & " thick"
    ''' <summary>
    ''' Chr(34) is a double-quote character, so "1.5" followed by a suffix reads 1.5" thick or 1.5"
    ''' length.
    ''' </summary>
    Protected Const MULL_LENGTH_SUFFIX As String = Chr(34) & " length"
    ''' <summary>
    ''' Same text as SEGMENT_PREFIX_MULL.
    ''' </summary>
    Protected Const MULL_TYPE_REMOVE_STRING As String = "Mull"

    ' Overall Size
    Protected Const OVERALL_SIZE_DELIMITER_TOKEN As String = "[OASIZE_DELIM]"
    ''' <summary>
    ''' Placeholder tokens wrapped in square brackets. Replacing OVERALL_SIZE_DELIMITER_TOKEN with
    ''' its default turns 36[OASIZE_DELIM]48 into 36x48.
    ''' </summary>
    Protected Const OPERATION_DELIMITER_TOKEN As String = "[OP_DELIM]"
    Protected Const OVERALL_SIZE_DELIMITER_DEFAULT As String = "x"
    ''' <summary>
    ''' The operation default is a slash, so two operations X and Y joined this way read X/Y.
    ''' </summary>
    Protected Const OPERATION_DELIMITER_DEFAULT As String = "/"

    ''' <summary>
    ''' Orders spaced by 100 leave room for new rows between neighbours.
    ''' </summary>
    Protected Const ORDER_INCREMENT As Integer = 100
    ''' <summary>
    ''' Integer division gives 100 \ 2 = 50, which lies halfway between two orders spaced 100 apart
    ''' (e.g. 150 between 100 and 200). An odd increment such as 101 would still give 50.
    ''' </summary>
    Protected Const ORDER_INSERT_OFFSET As Integer = (ORDER_INCREMENT \ 2)

    ''' <summary>
    ''' Row key text containing spaces and mixed case.
    ''' </summary>
    Protected Const ATTR_TABLE_UNUSED_ROW_KEY As String = "Do Not Use"

    ''' <summary>
    ''' The field name is "ShortDescription", which differs from the description names that follow.
    ''' </summary>
    Protected Const LINE_ITEM_DESCRIPTION_FIELD_NAME As String = "ShortDescription"
    ''' <summary>
    ''' Shares its "Description" ending with AccessoryDescriptionName and EXTRA_FIELD_PREFIX.
    ''' </summary>
    Protected Const STANDARD_DESCRIPTION_NAME As String = "StandardDescription"
    ''' <summary>The accessory description, taken for the line item after the standard one (named as "StandardDescription").</summary>
    Protected Const AccessoryDescriptionName As String = "AccessoryDescription"
    ''' <summary>
    ''' "Description" is also the ending of STANDARD_DESCRIPTION_NAME and AccessoryDescriptionName.
    ''' </summary>
    Protected Const EXTRA_FIELD_PREFIX As String = "Description"
#End Region
    ''' <summary>
    ''' Public and writable from outside the class.
    ''' </summary>
    Public Description_Settings As Struct_Description_Settings
    ''' <summary>
    ''' Maps each AWindow to its own list of strings, keyed by AWindow's equality. It has no
    ''' initializer, so it is Nothing until assigned.
    ''' </summary>
    Public KeysList As Dictionary(Of AWindow, List(Of String))

    'Constant of GrilleInfo template
    Private Const GrilleInfoPatternKey As String = "GrillePattern"
    ''' <summary>
    ''' GrilleInfoAppKey, GrilleInfoPatternKey and GrilleInfoLayoutKey equal the ITEM_KEY_ grille
    ''' texts. They are Private, so derived classes cannot use them.
    ''' </summary>
    Private Const GrilleInfoAppKey As String = "GrilleApp"
    Private Const GrilleInfoLayoutKey As String = "GrilleLayout"
    ''' <summary>
    ''' GrilleQA has no matching item key or section name in this file.
    ''' </summary>
    Private Const GrilleInfoQAKey As String = "GrilleQA"

#Region "Common variables for Partial Description"
#Region "SubUnit structures"
    ''' <summary>
    ''' Protected, so derived classes share this sub-unit state with the rest of the class.
    ''' </summary>
    Protected m_SubUnitInfo As SubUnitInformation
#End Region
#End Region

End Class
