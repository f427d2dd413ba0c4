/*
 * Copies one result row from a SqlDataReader into a clsLineItemMaster. The reader must already be
 * positioned on a row, and LineItemMasterID must be set on the object beforehand, because it is
 * never read from the reader here. Each column is looked up by name and assigned only when it is
 * not DBNull, so a null column leaves that property with the value it already had. The exceptions
 * are LastPKModification and LastEngineeringTime, which fall back to DateTime.MinValue, and
 * DMSServicePlaceholder, which falls back to false. Compressed columns are unzipped first: the
 * drawing image is turned into a Bitmap, and ReportValues is loaded into the object's serializable
 * list.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.ComponentModel;
using System.Timers;
using System.Drawing;
using System.Runtime.Caching;

using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;





namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Helper Functions

        #region Line Item Master

        /// <summary>
        /// Looking up a name that is not in the reader's result set throws
        /// IndexOutOfRangeException, so the query feeding this method must return every column
        /// named below. The ref flag is only ever set to true, when UnitDrawingComp is null;
        /// otherwise it keeps whatever value the caller passed in. A caller that starts it at false
        /// can therefore tell afterwards whether the drawing has to be looked up elsewhere.
        /// Integer-like columns converted with Convert.ToBoolean give false for 0 and true for any
        /// other value, so a tiny column holding 2 still reads as true.
        /// </summary>
        private void FillLineItemMasterObject(clsLineItemMaster oIM, SqlDataReader myReader, ref bool bCheckUnitDrawingTable)
        {
            // Assigned only inside the UnitDrawingImage branch, so no stream is created for rows
            // without an image.
            MemoryStream ms;
            // Stays null unless the image column holds data; nothing after the image block reads
            // it.
            byte[] aryImageAsByte = null;

            // Keeps a copy of the ID the object already carries, next to the working property.
            // Later changes to LineItemMasterID leave this copy as it was.
            oIM.OriginalLineItemMasterID = oIM.LineItemMasterID;

            // COLUMN: InitialConfigurationMethod
            if (myReader["InitialConfigurationMethod"] != System.DBNull.Value)
                oIM.InitialConfigurationMethod = (InitialConfigurationMethods)Convert.ToInt32(myReader["InitialConfigurationMethod"]);

            // COLUMN: UnitDrawingComp
            if (myReader["UnitDrawingComp"] == System.DBNull.Value)
                bCheckUnitDrawingTable = true;
            else if (myReader["UnitDrawingComp"] != System.DBNull.Value)
                oIM.SerializedDrawingPrimesNative = (byte[])myReader["UnitDrawingComp"];

            // COLUMN: UnitDrawingImage
            if (myReader["UnitDrawingImage"] != System.DBNull.Value)
            {
                // The stored image is compressed, so it is unzipped before the bytes are handed to
                // the Bitmap.
                aryImageAsByte = ZALDETIA.CommonLibrary.Zip.UnZipDataByte((byte[])myReader["UnitDrawingImage"]);
                // The stream is left open on purpose: a Bitmap built from a stream keeps reading
                // from it for as long as the image is in use.
                ms = new System.IO.MemoryStream();
                // Copies the whole unzipped buffer, starting at offset 0, so the stream holds
                // exactly the decompressed image bytes.
                ms.Write(aryImageAsByte, 0, aryImageAsByte.Length);
                // The Bitmap is handed to SetImage instead of being assigned to a property
                // directly.
                oIM.SetImage(new Bitmap(ms));
            }

            // COLUMN: SpecialUnitDrawingComp
            if (myReader["SpecialUnitDrawingComp"] != System.DBNull.Value)
                oIM.SpecialUnitDrawingNative = (byte[])myReader["SpecialUnitDrawingComp"];

            // COLUMN: SpecialUnitDrawingSet
            if (myReader["SpecialUnitDrawingSet"] != System.DBNull.Value)
                oIM.SpecialUnitDrawingSet = Convert.ToBoolean(myReader["SpecialUnitDrawingSet"]);

            // COLUMN: HashCode
            if (myReader["HashCode"] != System.DBNull.Value)
                oIM.HashCode = (string)myReader["HashCode"];

            // COLUMN: HashCodeNoLineItemNumbers
            if (myReader["HashCodeNoLineItemNumbers"] != System.DBNull.Value)
                oIM.HashCodeNoLineNumbers = (string)myReader["HashCodeNoLineItemNumbers"];

            // COLUMN: HashCodeLineItemNumbers
            if (myReader["HashCodeLineItemNumbers"] != System.DBNull.Value)
                oIM.HashCodeLineItemNumbers = (string)myReader["HashCodeLineItemNumbers"];

            // Column: QuoteVerificationStatus
            if (myReader["QuoteVerificationStatus"] != System.DBNull.Value)
                oIM.QuoteVerificationStatus = (QuoteVerificationStatuses)Convert.ToInt32(myReader["QuoteVerificationStatus"]);

            // Column: QuoteVerificationCompletedUserID
            if (myReader["QuoteVerificationCompletedUserID"] != System.DBNull.Value)
                oIM.QuoteVerificationCompletedUserID = (Guid)myReader["QuoteVerificationCompletedUserID"];

            // Column: QuoteVerificationStatusModifiedUserID
            if (myReader["QuoteVerificationStatusModifiedUserID"] != System.DBNull.Value)
                oIM.QuoteVerificationStatusModifiedUserID = (Guid)myReader["QuoteVerificationStatusModifiedUserID"];

            // COLUMN: UnitConfigHashCode
            if (myReader["UnitConfigHashCode"] != System.DBNull.Value)
            {
                // The direct (string) cast requires a character column; any other SQL type would
                // throw InvalidCastException here.
                oIM.UnitConfigurationHashCode = (string)myReader["UnitConfigHashCode"];
                // Records the hash as it was loaded. Because strings are immutable, a later
                // reassignment of UnitConfigurationHashCode leaves this copy unchanged.
                oIM.OriginalUnitConfigurationHashCode = oIM.UnitConfigurationHashCode;
            }

            // COLUMN: UnitConfigHashCodeCheckDigit
            if (myReader["UnitConfigHashCodeCheckDigit"] != System.DBNull.Value)
                oIM.UnitConfigurationHashCheckDigit = (int)myReader["UnitConfigHashCodeCheckDigit"];

            // COLUMN: UnitDrawingHashCode
            if (myReader["UnitDrawingHashCode"] != System.DBNull.Value)
                oIM.UnitDrawingHashCode = (string)myReader["UnitDrawingHashCode"];

            // COLUMN: CustomHashCode
            if (myReader["CustomHashCode"] != System.DBNull.Value)
                oIM.CustomHashCode = (string)myReader["CustomHashCode"];

            // COLUMN: CustomIntegrationHashCode
            if (myReader["CustomIntegrationHashCode"] != System.DBNull.Value)
                oIM.CustomIntegrationHashCode = (string)myReader["CustomIntegrationHashCode"];

            // COLUMN: UnitDrawingHashCodeCheckDigit
            if (myReader["UnitDrawingHashCodeCheckDigit"] != System.DBNull.Value)
                oIM.UnitDrawingHashCheckDigit = (int)myReader["UnitDrawingHashCodeCheckDigit"];

            // Column: CallConfiguratorOnQtyChange
            if (myReader["CallConfiguratorOnQtyChangeTiny"] != System.DBNull.Value)
                oIM.CallConfiguratorOnQtyChange = Convert.ToBoolean(myReader["CallConfiguratorOnQtyChangeTiny"]);

            // Columns: Quantity
            if (myReader["Quantity"] != System.DBNull.Value)
                oIM.Quantity = Convert.ToSingle(myReader["Quantity"]);

            // Columns: GenerateBOM
            if (myReader["GenerateBOMTiny"] != System.DBNull.Value)
                oIM.GenerateBOM = Convert.ToBoolean(myReader["GenerateBOMTiny"]);

            // Columns: Token
            if (myReader["token"] != System.DBNull.Value)
                oIM.Token = (string)myReader["token"];

            // COLUMN: DescriptionXML
            if (myReader["DescriptionXML"] != System.DBNull.Value)
                oIM.DescriptionXML = (string)myReader["DescriptionXML"];
            
            // COLUMN: FromQuoteTemplate
            if (myReader["FromQuoteTemplate"] != System.DBNull.Value)
                oIM.isFromQuoteTemplate = Convert.ToBoolean(myReader["FromQuoteTemplate"]);

            // COLUMN: QuantityCanHaveDecimal
            if (myReader["QuantityCanHaveDecimalTiny"] != System.DBNull.Value)
                oIM.QuantityCanHaveDecimal = Convert.ToBoolean(myReader["QuantityCanHaveDecimalTiny"]);

            // COLUMN: ItemID
            if (myReader["ItemID"] != System.DBNull.Value)
                oIM.ItemID = (int)myReader["ItemID"];

            // COLUMN: UseablePermission
            if (myReader["UseablePermission"] != System.DBNull.Value)
                oIM.UseablePermission = (UseablePermissions)Convert.ToInt32(myReader["UseablePermission"]);

            // COLUMN: LeadTime
            oIM.LeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(myReader["LeadTime"]);
            // The raw reader values, DBNull included, go straight to LeadTimeStatic with no null
            // check here. Null handling for both lead times is therefore up to that helper, unlike
            // the guarded columns around it.
            oIM.PurchasingLeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(myReader["PurchasingLeadTime"]);

            // COLUMN: TotalPrice
            if (myReader["TotalPrice"] != System.DBNull.Value)
                oIM.Price = (double)Convert.ToDecimal(myReader["TotalPrice"]);

            // COLUMN: ConfiguratorID
            if (myReader["ConfiguratorID"] != System.DBNull.Value)
                oIM.ConfiguratorID = (Guid)myReader["ConfiguratorID"];
           
            // COLUMN: ConfiguratorVersion
            if (myReader["ConfiguratorVersion"] != System.DBNull.Value)
                oIM.ConfiguratorVersion = (Guid)myReader["ConfiguratorVersion"];
            
            // COLUMN: PKVersion
            if (myReader["PKVersion"] != System.DBNull.Value)
                oIM.ProductKnowledgeVer = (int)myReader["PKVersion"];

            // COLUMN: LineNumber
            if (myReader["LineNumber"] != System.DBNull.Value)
            {
                // The unboxing cast (int) succeeds only if the column comes back as a 32-bit
                // integer. A smallint or bigint column would throw, which is not true of the
                // Convert.ToInt32 calls used elsewhere.
                oIM.Number = (int)myReader["LineNumber"];
                // Keeps the loaded line number beside the working Number. If LineNumber is null,
                // neither value is touched.
                oIM.OrigNumber = oIM.Number;
            }

            // COLUMN: NumberLocked
            if (myReader["NumberLocked"] != System.DBNull.Value)
                oIM.NumberLocked = Convert.ToBoolean(myReader["NumberLocked"]);

            // COLUMN: SourceLineItemMaster
            if (myReader["SourceLineItemMaster"] != System.DBNull.Value)
                oIM.SourceLineItemMaster = (Guid)myReader["SourceLineItemMaster"];

            // COLUMN: NeedsExtraServerProcessing
            if (myReader["NeedsExtraServerProcessing"] != System.DBNull.Value)
                oIM.NeedsExtraServerProcessing = Convert.ToBoolean(myReader["NeedsExtraServerProcessing"]);

            // COLUMN: SelectedEstimateLine
            if (myReader["SelectedEstimateLine"] != System.DBNull.Value)
                oIM.SelectedEstimateLine = Convert.ToBoolean(myReader["SelectedEstimateLine"]);

            // COLUMN: IsDealerQuoteLine
            if (myReader["IsDealerQuoteLine"] != System.DBNull.Value)
                oIM.IsDealerQuoteLine = Convert.ToBoolean(myReader["IsDealerQuoteLine"]);

            // COLUMN: LastPKUpdateSkipStatus
            if (myReader["LastPKUpdateSkipStatus"] != System.DBNull.Value)
                oIM.LastPKUpdateSkipStatus = (PerformUpdatePKSkipReason)Convert.ToInt32(myReader["LastPKUpdateSkipStatus"]);

            // COLUMN: ReportValues
            if (myReader["ReportValues"] != System.DBNull.Value)
                ((WELLERIABinarySerializationArrayList)oIM.ReportValues).LoadBinarySerialization(Zip.UnZipDataByte((byte[])myReader["ReportValues"]));

            // COLUMN: ContractAdjustment
            if (myReader["ContractAdjustment"] != System.DBNull.Value)
                oIM.ContractAdjustment = Convert.ToBoolean(myReader["ContractAdjustment"]);

            // COLUMN: LineItemOptionsExtracted
            if (myReader["LineItemOptionsExtracted"] != System.DBNull.Value)
                oIM.LineItemOptionsExtracted = (LineItemOptionsExtractedStatus)Convert.ToInt32(myReader["LineItemOptionsExtracted"]);

            // COLUMN: StopType
            if (myReader["StopType"] != System.DBNull.Value)
                oIM.StopType = (StopTypeEnum)Convert.ToInt32(myReader["StopType"]);

            // COLUMN: Description
            if (myReader["Description"] != System.DBNull.Value)
                oIM.Description = (string)myReader["Description"];

            // COLUMN: ClientSKUID
            object oValue = myReader["ClientSKUID"];
            // The column is fetched once into oValue and reused for both the test and the
            // assignment, instead of indexing the reader twice as the other columns do.
            if (oValue != System.DBNull.Value)
                oIM.ClientSKUID = (int)oValue;

            // COLUMN: ClientSKUVersion
            oValue = myReader["ClientSKUVersion"];
            // oValue is reused for the next column. Each value is tested right after it is read,
            // so a stale value from ClientSKUID cannot leak into ClientSKUVersion.
            if (oValue != System.DBNull.Value)
                oIM.ClientSKUVersion = (int)oValue;

            // COLUMN: ReturnLIM
            if (myReader["ReturnLIM"] != System.DBNull.Value)
                oIM.ReturnLIM = (ReturnLIMTypes)Convert.ToInt32(myReader["ReturnLIM"]);

            // COLUMN: PKVersionNumber
            if (myReader["PKVersionNumber"] != System.DBNull.Value)
                oIM.PKVersionNumber = Convert.ToInt32(myReader["PKVersionNumber"]);

            // Same guarded pattern as above. A null column keeps the current
            // ExcludeFromPostOrderIntegrations value; a non-null one is run through
            // Convert.ToBoolean.
            if (myReader["ExcludeFromPostOrderIntegrations"] != System.DBNull.Value)
                oIM.ExcludeFromPostOrderIntegrations = Convert.ToBoolean(myReader["ExcludeFromPostOrderIntegrations"]);

            // COLUMN: ConfiguratorClass
            if (myReader["ConfiguratorClass"] != System.DBNull.Value)
                oIM.ConfiguratorClass = (ConfiguratorClasses)Convert.ToInt32(myReader["ConfiguratorClass"]);

            // COLUMN: UnitConfigLastModified
            if (myReader["UnitConfigLastModified"] != System.DBNull.Value)
                oIM.UnitConfigLastModified = Convert.ToDateTime(myReader["UnitConfigLastModified"]);

            // COLUMN: DealerVendorID
            if (myReader["DealerVendorID"] != System.DBNull.Value)
                oIM.DealerVendor.VendorID = (int)myReader["DealerVendorID"];

            // COLUMN: DealerVendorQuoteID
            if (myReader["DealerVendorQuoteID"] != System.DBNull.Value)
                oIM.DealerVendor.QuoteID = (Guid)myReader["DealerVendorQuoteID"];

            // COLUMN: VendorQuoteStatus
            if (myReader["VendorQuoteStatus"] != System.DBNull.Value)
                oIM.DealerVendor.VendorQuoteStatus = (QuoteStatus)Convert.ToByte(myReader["VendorQuoteStatus"]);

            // COLUMN: BrandID
            if (myReader["BrandID"] != System.DBNull.Value)
                oIM.BrandID = Convert.ToInt32(myReader["BrandID"]);

            // COLUMN: Deleted
            if (myReader["Deleted"] != System.DBNull.Value)
                oIM.Deleted = Convert.ToBoolean(myReader["Deleted"]);

            // COLUMN: LastPKModification
            if (myReader["LastPKModification"] == System.DBNull.Value)
                oIM.LastPKModification = DateTime.MinValue;
            else
                oIM.LastPKModification = Convert.ToDateTime(myReader["LastPKModification"]);

            // COLUMN: LastEngineeringTime
            if (myReader["LastEngineeringTime"] == System.DBNull.Value)
                oIM.LastEngineeringTime = DateTime.MinValue;
            else
                oIM.LastEngineeringTime = Convert.ToDateTime(myReader["LastEngineeringTime"]);

            // Unlike most flags here, a null value explicitly resets the property to false. The
            // (bool) cast also requires a bit column: a tinyint would come back as a byte and
            // throw InvalidCastException.
            if (myReader["DMSServicePlaceholder"] == System.DBNull.Value)
                oIM.DMSServicePlaceholder = false;
            else
                oIM.DMSServicePlaceholder = (bool)myReader["DMSServicePlaceholder"];

            // COLUMN: PartUnitOfMeasureSource
            if (myReader["PartUnitOfMeasureSource"] != System.DBNull.Value)
                oIM.PartUnitOfMeasureSource = (PartUnitOfMeasureSource)Convert.ToByte(myReader["PartUnitOfMeasureSource"]);

            // COLUMN: PKCultureID
            if (myReader["PKCultureID"] != System.DBNull.Value)
                oIM.PKCultureID = Convert.ToInt32(myReader["PKCultureID"]);

            // COLUMN: CustomLineName
            if (myReader["CustomLineName"] != System.DBNull.Value)
                oIM.TouchQuote.CustomLineName = (string)myReader["CustomLineName"];

            // COLUMN: SecondMeasureStatus
            if (myReader["SecondMeasureStatus"] != System.DBNull.Value)
                oIM.TouchQuote.SecondMeasureStatus = (SecondMeasureStatus)Convert.ToInt16(myReader["SecondMeasureStatus"]);

            // COLUMN: VendorIndependentPricing
            if (myReader["VendorIndependentPricing"] != System.DBNull.Value)
                oIM.VendorIndependentPricing = Convert.ToBoolean(myReader["VendorIndependentPricing"]);
            
            // COLUMN: IntegrationID
            if (myReader["IntegrationID"] != System.DBNull.Value)
                oIM.IntegrationID = (string)myReader["IntegrationID"];
            
            // A null ReorderFlag keeps the object's current value, because the property is only
            // assigned when the column has data.
            if (myReader["ReorderFlag"] != System.DBNull.Value)
                oIM.ReorderFlag = Convert.ToBoolean(myReader["ReorderFlag"]);

            // Column: CentralizedProductFilterRuleVersion
            if (myReader["CentralizedProductFilterRuleVersion"] != System.DBNull.Value)
                oIM.CentralizedProductFilterRuleVersion = Convert.ToInt32(myReader["CentralizedProductFilterRuleVersion"]);

            // As with the other guarded flags, Rejected is assigned only when the column is not
            // null. Numeric values go through Convert.ToBoolean, so 0 becomes false and any other
            // value becomes true.
            if (myReader["Rejected"] != System.DBNull.Value)
                oIM.Rejected = Convert.ToBoolean(myReader["Rejected"]);

            // Converting through ToString and the Guid constructor accepts either a
            // uniqueidentifier column or a text column in Guid format. A string that is not a
            // valid Guid throws FormatException.
            if (myReader["ImageFileID"] != System.DBNull.Value)
                oIM.ImageFileID = new Guid(myReader["ImageFileID"].ToString());

            // COLUMN: CanceledTiny
            if (myReader["CanceledTiny"] != System.DBNull.Value)
                oIM.CanceledValue = Convert.ToInt32(myReader["CanceledTiny"]);

            // Column: SKUIdentifier
            if (myReader["SKUIdentifier"] != System.DBNull.Value)
            {
                // A direct string cast, so this column must come back as character data.
                oIM.SKUIdentifier = (string)myReader["SKUIdentifier"];
                // Stores the loaded SKU identifier as OldSKUIdentifier. Later edits to
                // SKUIdentifier can then be compared against the value read from the database;
                // both stay unassigned when the column is null.
                oIM.OldSKUIdentifier = oIM.SKUIdentifier;
            }
        }

        #endregion

        #endregion
    }
}
