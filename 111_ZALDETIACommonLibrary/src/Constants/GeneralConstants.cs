/*
 * Gathers shared sentinel values, user messages, file names and fixed user IDs as static members,
 * with no behaviour of its own.
 */
using System;

namespace ZALDETIA.CommonLibrary.Constants
{
    /// <summary>
    /// GeneralConstants is a class containing constants used throughout FENMERO,
    /// but ARE NOT in another constants file
    /// </summary>
    public static class GeneralConstants
    {
        //undefined
        public const float UNDEFINED = -1e+9f; // Any "Undefined" floats are now set to this value.
        /// <summary>
        /// A string sentinel kept separately from the float UNDEFINED; text comparisons must use
        /// exactly this value.
        /// </summary>
        public const string UNDEFINED_STR = "-999999999";

        //to be determined string
        public const string TO_BE_DETERMINED = "T.B.D.";

        //empty field
        public const string EMPTY_FIELD = "---";

        //directories
        public static string DEBUGProjectsDirectory = @"C:\Projects\";

        //files
        public static string APP_VERSION_FILE { get; private set; } = @"FENMERO_App.ver";
        /// <summary>
        /// These file names have private setters, so only this class can change them.
        /// </summary>
        public static string CUSTOM_APP_VERSION_FILE { get; private set; } = @"FENMERO_CustomApp.ver";
        public const string LINE_ITEM_MASTER_SYNC_ISSUE = "This quote is missing line item information.  Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines";
        /// <summary>
        /// Const values are copied into calling assemblies when those are built, so changing one
        /// means rebuilding the callers. DeterminePPlusDBFile checks this Access name after the
        /// SQLite name.
        /// </summary>
        public const string PK_DATABASE_NAME = "ParadigmPlus.mdb";
        public const string LAST_PK_ACCESS_FILE = "pk_access.txt";
        public const string STANDARD_DATE_FORMAT = "yyyy-MM-dd";
        public const string ATTRIBUTE_DISPLAY_NO_ANSWER = "N/A";
        /// <summary>
        /// Checked before PK_DATABASE_NAME, so a folder holding both files is used as SQLite.
        /// </summary>
        public const string PK_SQLITE_DATABASE_NAME = "ParadigmPlus.db3";
        public const string PK_DAT_FILE_NAME = "PKInfo.dat";
        public const string PATCH_FILE_EXTENSION = ".patch";
        public const string MANUAL_FILE_EXTENSION = ".manual";
        /// <summary>
        /// The two extensions above combined, patch then manual.
        /// </summary>
        public const string PATCH_MANUAL_FILE_EXTENSION = ".patch.manual";

        /// <summary>
        /// Fixed user IDs with private setters, so no code outside this class can reassign them.
        /// </summary>
        public static Guid OrderProcessUserID { get; private set; } = new Guid("87C1044F-E3F7-488F-91A8-86309DC3F792");
        public static Guid PKUpdateUserID { get; private set; } = new Guid("e3b25c14-8c8b-475e-ad50-63377bea0ffb");
        public const string SKU_HASHCODE_LINE_EXTRAFIELD_NAME = "StockUnitHashCodeList";
    }

    public static class TouchQuoteConstants
    {
        /// <summary>
        /// Unlike a const, a static readonly Guid is read at run time, so callers see its current
        /// value without being rebuilt.
        /// </summary>
        public static readonly Guid Product_Selection_Guid = new Guid("7792d2e0-70a6-4201-8437-698a140a82ec");
    }
}
