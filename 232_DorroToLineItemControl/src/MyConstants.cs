/// <summary>
/// Collects constant sizes and limits for the line-item layout: font settings, header and label
/// heights, and widths and heights for LI and LIM cells, pricing areas and detail pages. The class
/// is abstract and has only const members, so it is never instantiated; C# copies const values into
/// each caller at compile time, so callers must be rebuilt after a change.
/// </summary>
public abstract class MyConstants
{
  public const int HOVER_WIDTH = 500;
  public const int FONT_SIZE = 9;
  public const string FONT_FAMILY = "Microsoft Sans Serif";

  public const int MAX_LI = 50;
  public const int OFFSET = 10;
  public const int MAX_STRING_LENGTH = 75;
  public const int EXTRA_ICON_SPACER = 5;

  public const int LI_EXTRA_ICON_WIDTH = 20;
  public const int LI_EXTRA_ICON_HEIGHT = 20;

  //Columns
  public const int HEADER_WIDTH = 18;
  public const int HEADER_HEIGHT = 110;
  /// <summary>
  /// Derived value: 110 + 30 = 140, so it follows any change to HEADER_HEIGHT.
  /// </summary>
  public const int HEADER_HEIGHTWITHICONS = HEADER_HEIGHT+30;
  public const int LABEL_HEIGHT = 20;
  /// <summary>
  /// Derived value: 110 - 20 = 90, the header height left after the label.
  /// </summary>
  public const int CONTENT_HEIGHT = HEADER_HEIGHT - LABEL_HEIGHT;

  //Columns
  public const int LIM_WIDTH = 258;
  public const int LIM_HEIGHT = 110;

  //Rows
  public const int LIM_NUMBER_WIDTH = 90;

  public const int LIM_Quantity_WIDTH = 60;
  public const int LIM_Quantity_HEIGHT = 60;

  public const int LIM_PKVERSION_WIDTH = 60;
  public const int LIM_PKVERSION_HEIGHT = 30;

  public const int LIM_ERRORMESSAGE_WIDTH = 150;
  public const int LIM_ERRORMESSAGE_HEIGHT = 30;

  public const int LIM_EXTRAICONS_WIDTH = 90;
  public const int LIM_EXTRAICONS_HEIGHT = 30;

  /// <summary>
  /// Tied to LIM_NUMBER_WIDTH, so both stay 90 together.
  /// </summary>
  public const int LIM_IMAGE_WIDTH = LIM_NUMBER_WIDTH;

  //Columns
  public const int LI_WIDTH = 873;
  public const int LI_WIDTH_S = 763;
  public const int LI_HEIGHT = 110;
  /// <summary>
  /// Derived value: 110 + 30 = 140, matching HEADER_HEIGHTWITHICONS only while LI_HEIGHT equals
  /// HEADER_HEIGHT.
  /// </summary>
  public const int LI_HEIGHTWITHICONS = LI_HEIGHT + 30;

  //Rows
  public const int LI_NUMBER_WIDTH = 60;
  public const int LI_NUMBER_HEIGHT = 60;

  public const int LI_QUANTITY_WIDTH = 60;
  public const int LI_QUANTITY_HEIGHT = 60;

  public const int LI_LEAD_WIDTH = 60;
  public const int LI_LEAD_HEIGHT = 30;

  public const int LI_PKVERSION_WIDTH = 60;
  public const int LI_PKVERSION_HEIGHT = 30;

  public const int LI_EXTRAICONS_WIDTH = 220;
  public const int LI_EXTRAICONS_HEIGHT = 30;

  public const int LI_ERRORMESSAGE_WIDTH = 635;
  public const int LI_ERRORMESSAGE_HEIGHT = 30;

  public const int LI_IMAGE_WIDTH = 100;
  public const int LI_DESCR_WIDTH = 100;
  public const int LI_COMMENT_WIDTH = 110;

  public const int LI_MFRDLRCTR_WIDTH = 125;

  public const int LI_MFR_WIDTH = 100;
  public const int LI_MFR_HEIGHT = 30;
  public const int LI_MFR_PIC_WIDTH = 25;
  public const int LI_MFR_PRICING_WIDTH = 400;

  public const int LI_DLR_WIDTH = 100;
  public const int LI_DLR_HEIGHT = 30;
  public const int LI_DLR_PIC_WIDTH = 25;
  public const int LI_DLR_PRICING_WIDTH = 400;

  public const int LI_CTR_WIDTH = 125;
  public const int LI_CTR_HEIGHT = 30;
  public const int LI_CTR_PRICING_WIDTH = 400;

  public const int LI_PRICE_WIDTH = 100;
  public const int LI_LIST_PRICE_WIDTH = 100;
  public const int LI_EXTD_PRICE_WIDTH = 100;
  public const int LI_CUSTOM_PRICE_WIDTH = 18;
  public const int LI_CUSTOM_PRICE_HEIGHT = 20;

  public const int DETAIL_BUTTON_HEIGHT = 18;
  public const int DETAIL_BUTTON_WIDTH = 18;

  /// <summary>
  /// 240 and 855 equal LIM_WIDTH and LI_WIDTH less HEADER_WIDTH (258 - 18, 873 - 18), but they are
  /// literals and don't change with those constants.
  /// </summary>
  public const int LIM_DETAIL_PAGE_WIDTH = 240;
  public const int LI_DETAIL_PAGE_WIDTH = 855;

  public const int LIM_DETAIL_PAGE_HEIGHT = 80;
  public const int LI_DETAIL_PAGE_HEIGHT = 80;
}
