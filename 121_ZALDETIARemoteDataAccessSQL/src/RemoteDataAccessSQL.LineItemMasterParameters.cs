/*
 * Partial RemoteDataAccessSQL members that write and read line item and configurator data in SQL
 * Server. Each method runs its SQL inside a lambda given to m_oRetry.ExecuteWithRetry, which
 * supplies the connection and, in some overloads, a transaction. FillLineItemMasterParameters
 * turns a clsLineItemMaster into the named parameters of a command it is given. It maps empty
 * strings, empty GUIDs, zero IDs and unset dates to DBNull, and returns a history record built on
 * the same connection and transaction. The other members look up configurator version data,
 * archive status and dates, and the applications allowed to users and groups. GetVersionInfo and
 * GetVersionID memoize results in m_dicVersionInfo and m_dicVersionIDs under m_oLockObject, so the
 * cache check, the query and the insert happen as one step per key.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Net.Http;
using System.Text;
using System.Reflection;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using ZALDETIA;
using ZALDETIA.History;
using System.Threading;
using ZALDETIA.IDataAccess;
using Newtonsoft.Json;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		#region Data Update

        /// <summary>
        /// Sets the SentToBackendSystem flag on every lineitems row whose lineitemmasterid matches,
        /// so all line items of one master change together. A master ID with no rows updates
        /// nothing, and ExecuteNonQuery raises no error for that.
        /// </summary>
        public override void UpdateLineItemMasterSentToBackendSystem(Guid lineItemMasterID, bool sentToBackendSystem)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (var cmd = new SqlCommand("update lineitems set SentToBackendSystem = @SentToBackendSystem where lineitemmasterid = @lineitemmasterid", conn, trans))
                {
                    // The bool becomes 1 or 0 through Convert.ToInt32, so true writes 1 and false
                    // writes 0.
                    cmd.Parameters.AddWithValue("@SentToBackendSystem", Convert.ToInt32(sentToBackendSystem));
                    cmd.Parameters.AddWithValue("@lineitemmasterid", lineItemMasterID);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Only adds parameters to cmd, whose SQL text is set by the caller; nothing is executed
        /// here. The history service is given conn and trans, so these must be the connection and
        /// transaction the command will later run under. The parameter names added here must match
        /// the names the command text uses.
        /// </summary>
        private void FillLineItemMasterParameters(SqlCommand cmd, clsLineItemMaster oIM, out LineItemMasterHistory history, Guid? parentLineItemMasterID,
            DateTime quoteLastModified, LineItemMasterExistingData existingData, SqlConnection conn, SqlTransaction trans)
        {
            //We don't persist hash codes for SQLCE
            cmd.Parameters.Add("@HashCode", SqlDbType.Char).Value = DBNull.Value;
            cmd.Parameters.Add("@HashCodeNoLineItemNumbers", SqlDbType.Char).Value = DBNull.Value;
            cmd.Parameters.Add("@HashCodeLineItemNumbers", SqlDbType.Char).Value = DBNull.Value;
            // A null parent and Guid.Empty are handled alike, and both store NULL.
            if (parentLineItemMasterID.HasValue && parentLineItemMasterID.Value != Guid.Empty)
            {
                cmd.Parameters.Add("@ParentLineItemMasterID", SqlDbType.UniqueIdentifier).Value = parentLineItemMasterID.Value;
            }
            else
            {
                cmd.Parameters.Add("@ParentLineItemMasterID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }
            // The out history is produced from oIM as it stands before any of the following
            // parameters are read, using the caller's connection and transaction.
            history = _historyService.CreateLineItemMasterHistoryXML(oIM, conn, trans);

            // These flags go into TinyInt parameters as the 0 or 1 that Convert.ToInt32 gives for
            // a bool; SqlClient converts the int to the TinyInt type when the command runs.
            cmd.Parameters.Add("@CallConfiguratorOnQtyChangeTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oIM.CallConfiguratorOnQtyChange);
            cmd.Parameters.Add("@UseablePermission", SqlDbType.TinyInt).Value = Convert.ToInt32(oIM.UseablePermission);
            // QuoteVerificationStatus is passed without conversion, so its value has to fit the
            // TinyInt range of 0 to 255.
            cmd.Parameters.Add("@QuoteVerificationStatus", SqlDbType.TinyInt).Value = oIM.QuoteVerificationStatus;
            // Both user IDs are passed unchanged, without the empty-to-NULL mapping used for
            // ParentLineItemMasterID and the other GUIDs in this method.
            cmd.Parameters.Add("@QuoteVerificationCompletedUserID", SqlDbType.UniqueIdentifier).Value = oIM.QuoteVerificationCompletedUserID;
            cmd.Parameters.Add("@QuoteVerificationStatusModifiedUserID", SqlDbType.UniqueIdentifier).Value = oIM.QuoteVerificationStatusModifiedUserID;

            cmd.Parameters.Add("@Quantity", SqlDbType.Float).Value = oIM.Quantity;
            cmd.Parameters.Add("@QuantityCanHaveDecimalTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oIM.QuantityCanHaveDecimal);
            cmd.Parameters.Add("@ItemID", SqlDbType.Int).Value = oIM.ItemID;
            // Price is stored as a double-precision value in a Float column.
            cmd.Parameters.Add("@TotalPrice", SqlDbType.Float).Value = oIM.Price;
            cmd.Parameters.Add("@LeadTime", SqlDbType.Int).Value = oIM.LeadTime;
            cmd.Parameters.Add("@PurchasingLeadTime", SqlDbType.Int).Value = oIM.PurchasingLeadTime;
            cmd.Parameters.Add("@LineNumber", SqlDbType.Int).Value = oIM.Number;
            cmd.Parameters.Add("@NumberLocked", SqlDbType.TinyInt).Value = Convert.ToInt32(oIM.NumberLocked);
            cmd.Parameters.Add("@GenerateBOMTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oIM.GenerateBOM);
            // SecondMeasureStatus is read through oIM.TouchQuote, so TouchQuote has to be non-null
            // here, as it must be again for CustomLineName near the end.
            cmd.Parameters.Add("@SecondMeasureStatus", SqlDbType.TinyInt).Value = Convert.ToInt16(oIM.TouchQuote.SecondMeasureStatus);
            // A null token and an empty token both store NULL; a non-empty token is stored as
            // given.
            if (oIM.Token != null && oIM.Token.Length > 0)
            {
                cmd.Parameters.Add("@Token", SqlDbType.VarChar).Value = oIM.Token;
            }
            else
            {
                cmd.Parameters.Add("@Token", SqlDbType.VarChar).Value = DBNull.Value;
            }
            /********************************************************************
             **** PK First Migration Parameters
             ********************************************************************/
            if (oIM.IsUnitConfigurationLoaded)
            {
                //if we are using the new method and there is a valid hash code, don't serialize the config, we'll generate it from the json that
                // is stored by the hash code.  We don't destroy our in-memory structure in case anyone else needs, but generally it is generated
                // uniformly from our json definition.
                if (UseUnitConfigHashing && oIM.UnitConfigurationHashCode != null && oIM.UnitConfigurationHashCode.Length > 0)
                {
                    // Both blob parameters are still added, as NULL, so a command text that names
                    // them has values on this path too.
                    cmd.Parameters.Add("@UnitConfigurationComp", SqlDbType.Image).Value = DBNull.Value;
                    cmd.Parameters.Add("@UnitConfigurationHistoryXMLComp", SqlDbType.Image).Value = DBNull.Value;
                }
                else if (oIM.UnitConfigurationNative != null && oIM.UnitConfigurationNative.Length > 0)
                {
                    // The native configuration bytes are written as they are, with no zipping,
                    // unlike the history blob below and ReportValues.
                    cmd.Parameters.Add("@UnitConfigurationComp", SqlDbType.Image).Value = oIM.UnitConfigurationNative;

                    // The history XML blob is only built when a window and door configuration is present.
                    // Otherwise @UnitConfigurationHistoryXMLComp is not added on this path, even
                    // though @UnitConfigurationComp is.
                    if (oIM.ConfiguratorTypeCount(ConfiguratorTypes.WindowAndDoor) > 0)
                    {
                        // Builds display data for oIM's WindowAndDoor configurator, serializes it
                        // with the true argument, and zips that serialization into the VarBinary
                        // history blob.
                        AttributeDisplayData oUnitConfigHistoryXML = new AttributeDisplayData(oIM, oIM.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor), false, false);

                        byte[] oZippedHistoryXML = Zip.ZipData(oUnitConfigHistoryXML.GetSerialization(true));
                        cmd.Parameters.Add("@UnitConfigurationHistoryXMLComp", SqlDbType.VarBinary).Value = oZippedHistoryXML;
                    }
                } else
                {
                    // This branch covers a loaded configuration with no native bytes on a path
                    // without a usable hash, and both blobs are stored as NULL. When
                    // IsUnitConfigurationLoaded is false, none of the three branches runs and
                    // neither blob parameter is added at all.
                    cmd.Parameters.Add("@UnitConfigurationComp", SqlDbType.Image).Value = DBNull.Value;
                    cmd.Parameters.Add("@UnitConfigurationHistoryXMLComp", SqlDbType.VarBinary).Value = DBNull.Value;
                }
            }

            // A null or empty configuration hash stores NULL. The check digit on the next
            // statement is written either way, whether or not a hash exists.
            if (oIM.UnitConfigurationHashCode != null && oIM.UnitConfigurationHashCode.Length > 0)
            {
                cmd.Parameters.Add("@UnitConfigHashCode", SqlDbType.Char).Value = oIM.UnitConfigurationHashCode;
            }
            else
            {
                cmd.Parameters.Add("@UnitConfigHashCode", SqlDbType.Char).Value = DBNull.Value;
            }
            cmd.Parameters.Add("@UnitConfigHashCodeCheckDigit", SqlDbType.Int).Value = oIM.UnitConfigurationHashCheckDigit;

            // The drawing hash follows the same rule as the configuration hash: null or empty
            // becomes NULL, and its check digit is always written.
            if (oIM.UnitDrawingHashCode != null && oIM.UnitDrawingHashCode.Length > 0)
            {
                cmd.Parameters.Add("@UnitDrawingHashCode", SqlDbType.Char).Value = oIM.UnitDrawingHashCode;
            }
            else
            {
                cmd.Parameters.Add("@UnitDrawingHashCode", SqlDbType.Char).Value = DBNull.Value;
            }
            cmd.Parameters.Add("@UnitDrawingHashCodeCheckDigit", SqlDbType.Int).Value = oIM.UnitDrawingHashCheckDigit;

            // The drawing blob is stored only when hashing is off and bytes exist. For example,
            // with UseUnitConfigHashing true, a 500-byte SerializedDrawingPrimesNative still
            // produces NULL.
            if (!UseUnitConfigHashing && oIM.SerializedDrawingPrimesNative != null && oIM.SerializedDrawingPrimesNative.Length > 0)
            {
                cmd.Parameters.Add("@UnitDrawingComp", SqlDbType.Image).Value = oIM.SerializedDrawingPrimesNative;   
            }
            else
            {
                cmd.Parameters.Add("@UnitDrawingComp", SqlDbType.Image).Value = DBNull.Value;
            }

            cmd.Parameters.Add("@ConfiguratorID", System.Data.SqlDbType.UniqueIdentifier).Value = oIM.ConfiguratorID;
            // the configurator table holds the version of the configurator for which oIM is configurated and computed
            cmd.Parameters.Add("@ConfiguratorVersion", System.Data.SqlDbType.UniqueIdentifier).Value = oIM.ConfiguratorVersion;
            // @PKVersion takes ProductKnowledgeVer, while @PKVersionNumber further down takes the
            // separate PKVersionNumber property.
            cmd.Parameters.Add("@PKVersion", System.Data.SqlDbType.Int).Value = oIM.ProductKnowledgeVer;
            if (oIM.Description != null && oIM.Description.Length > 0)
            {
                // The SqlDbType for the description comes from DetermineI18NStatus.GetVarCharType
                // given ConnectionString, so the character type depends on the connection rather
                // than being fixed here; null and empty descriptions both store NULL.
                cmd.Parameters.Add("@Description", DetermineI18NStatus.GetVarCharType(ConnectionString)).Value = oIM.Description;
            }
            else
            {
                cmd.Parameters.Add("@Description", DetermineI18NStatus.GetVarCharType(ConnectionString)).Value = DBNull.Value;
            }
            // Only Guid.Empty counts as "no source"; any other ID is stored as given.
            if (oIM.SourceLineItemMaster != Guid.Empty)
            {
                cmd.Parameters.Add("@SourceLineItemMaster", System.Data.SqlDbType.UniqueIdentifier).Value = oIM.SourceLineItemMaster;
            }
            else
            {
                cmd.Parameters.Add("@SourceLineItemMaster", System.Data.SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }
            cmd.Parameters.Add("@NeedsExtraServerProcessing", System.Data.SqlDbType.TinyInt).Value = Convert.ToInt32(oIM.NeedsExtraServerProcessing);
            // Although @IsDealerQuoteLine and @SelectedEstimateLine are Bit parameters and the
            // flags above are TinyInt, each one receives the 0 or 1 that Convert.ToInt32 gives for
            // a bool.
            cmd.Parameters.Add("@IsDealerQuoteLine", System.Data.SqlDbType.Bit).Value = Convert.ToInt32(oIM.IsDealerQuoteLine);
            cmd.Parameters.Add("@SelectedEstimateLine", System.Data.SqlDbType.Bit).Value = Convert.ToInt32(oIM.SelectedEstimateLine);
            cmd.Parameters.Add("@LastPKUpdateSkipStatus", System.Data.SqlDbType.Int).Value = Convert.ToInt32(oIM.LastPKUpdateSkipStatus);
            // An empty ReportValues collection stores NULL rather than a zipped empty
            // serialization. Count is read directly, so ReportValues itself has to be non-null.
            if (oIM.ReportValues.Count > 0)
            {
                // We need to make sure that we don't mutate the original collection when we zip it for the version history records
                // so we use the GetBinarySerialization on the collection object directly.
                cmd.Parameters.Add("@ReportValues", System.Data.SqlDbType.Image).Value = Zip.ZipData(oIM.ReportValues.GetBinarySerialization());
            }
            else
            {
                cmd.Parameters.Add("@ReportValues", System.Data.SqlDbType.Image).Value = System.DBNull.Value;
            }
            // Always passed as 0 from here; no property of oIM feeds this parameter.
            cmd.Parameters.Add("@BOMFailedRegeneration", System.Data.SqlDbType.Bit).Value = 0;
            // A null or empty DescriptionXML stores NULL; a non-empty one is sent as a Text
            // parameter.
            if (oIM.DescriptionXML != null && oIM.DescriptionXML.Length > 0)
            {
                cmd.Parameters.Add("@DescriptionXML", System.Data.SqlDbType.Text).Value = oIM.DescriptionXML;
            }
            else
            {
                cmd.Parameters.Add("@DescriptionXML", System.Data.SqlDbType.Text).Value = System.DBNull.Value;
            }
            // Only true is written, and false becomes NULL, so this method gives the column either
            // 1 or NULL. For example, a line not from a template saves NULL, not 0.
            if (oIM.isFromQuoteTemplate)
            {
                cmd.Parameters.Add("@FromQuoteTemplate", System.Data.SqlDbType.Bit).Value = oIM.isFromQuoteTemplate;
            }
            else
            {
                cmd.Parameters.Add("@FromQuoteTemplate", System.Data.SqlDbType.Bit).Value = System.DBNull.Value;
            }
            // If ContractAdjustment holds a number outside 0 to 255, Convert.ToByte throws
            // OverflowException here, while parameters are still being built and before anything
            // is sent.
            cmd.Parameters.Add("@ContractAdjustment", System.Data.SqlDbType.TinyInt).Value = Convert.ToByte(oIM.ContractAdjustment);

            // New with longer LIM Lists
            cmd.Parameters.Add("@LineItemOptionsExtracted", System.Data.SqlDbType.TinyInt).Value = (int)oIM.LineItemOptionsExtracted;

            // StopType, ReturnLIM and ConfiguratorClass are stored as the raw numbers their (int)
            // casts yield, so the stored values follow whatever numbers those members carry.
            cmd.Parameters.Add("@StopType", System.Data.SqlDbType.TinyInt).Value = (int)oIM.StopType;

            cmd.Parameters.Add("@ReturnLIM", System.Data.SqlDbType.TinyInt).Value = (int)oIM.ReturnLIM;

            cmd.Parameters.Add("@PKVersionNumber", System.Data.SqlDbType.Int).Value = oIM.PKVersionNumber;

            cmd.Parameters.Add("@ExcludeFromPostOrderIntegrations", System.Data.SqlDbType.Bit).Value = Convert.ToByte(oIM.ExcludeFromPostOrderIntegrations);
            cmd.Parameters.Add("@ConfiguratorClass", System.Data.SqlDbType.TinyInt).Value = (int)oIM.ConfiguratorClass;

            // A null DealerVendor and a VendorID of 0 or less are handled alike, and both dealer
            // parameters become NULL. The quote ID is considered only when the vendor ID is
            // positive. For example, VendorID 7 with an empty QuoteID stores 7 and NULL.
            if (oIM.DealerVendor != null && oIM.DealerVendor.VendorID > 0)
            {
                cmd.Parameters.Add("@DealerVendorID", System.Data.SqlDbType.Int).Value = oIM.DealerVendor.VendorID;
                if (oIM.DealerVendor.QuoteID != Guid.Empty)
                {
                    cmd.Parameters.Add("@DealerVendorQuoteID", System.Data.SqlDbType.UniqueIdentifier).Value = oIM.DealerVendor.QuoteID;
                }
                else
                {
                    cmd.Parameters.Add("@DealerVendorQuoteID", System.Data.SqlDbType.UniqueIdentifier).Value = DBNull.Value;
                }
            }
            else
            {
                cmd.Parameters.Add("@DealerVendorID", System.Data.SqlDbType.Int).Value = DBNull.Value;
                cmd.Parameters.Add("@DealerVendorQuoteID", System.Data.SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }

            // The strings are compared by value, and two nulls count as equal. If
            // OriginalUnitConfigurationHashCode is "AB" and the current hash is "CD", the server
            // time from existingData is written. If the two are equal, the stored
            // UnitConfigLastModified is re-sent; if it is DateTime.MinValue, no
            // @UnitConfigLastModified parameter is added at all. The "yyyy-MM-dd HH:mm:ss" text
            // drops fractions of a second, so 10:15:30.750 is written as 10:15:30.
            if (oIM.OriginalUnitConfigurationHashCode != oIM.UnitConfigurationHashCode)
            {
                cmd.Parameters.Add("@UnitConfigLastModified", System.Data.SqlDbType.DateTime).Value = existingData.ServerTime.ToString("yyyy-MM-dd HH:mm:ss");
            }
            else
            {
                if (oIM.UnitConfigLastModified != DateTime.MinValue)
                {
                    cmd.Parameters.Add("@UnitConfigLastModified", System.Data.SqlDbType.DateTime).Value = oIM.UnitConfigLastModified.ToString("yyyy-MM-dd HH:mm:ss");
                }
            }

            // The custom hash follows the same rule as the other hash codes: null or empty stores
            // NULL.
            if (oIM.CustomHashCode != null && oIM.CustomHashCode.Length > 0)
            {
                cmd.Parameters.Add("@CustomHashCode", System.Data.SqlDbType.Char).Value = oIM.CustomHashCode;
            }
            else
            {
                cmd.Parameters.Add("@CustomHashCode", System.Data.SqlDbType.Char).Value = DBNull.Value;
            }

            cmd.Parameters.Add("@BrandID", System.Data.SqlDbType.Int).Value = oIM.BrandID;

            // A rule version of zero or below means none and stores NULL. For example, 0 gives
            // NULL and 3 gives 3.
            if (oIM.CentralizedProductFilterRuleVersion > 0)
            {
                cmd.Parameters.Add("@CentralizedProductFilterRuleVersion", System.Data.SqlDbType.Int).Value = oIM.CentralizedProductFilterRuleVersion;
            }
            else
            {
                cmd.Parameters.Add("@CentralizedProductFilterRuleVersion", System.Data.SqlDbType.Int).Value = System.DBNull.Value;
            }

            // Rejected and Deleted are passed without conversion; SqlClient converts them to Bit
            // and TinyInt when the command runs.
            cmd.Parameters.Add("@Rejected", System.Data.SqlDbType.Bit).Value = oIM.Rejected;
            cmd.Parameters.Add("@Deleted", System.Data.SqlDbType.TinyInt).Value = oIM.Deleted;

            // default(DateTime) equals DateTime.MinValue, so this check and the
            // LastEngineeringTime check below both treat MinValue as unset and store NULL.
            if (oIM.LastPKModification == default(DateTime))
            {
                cmd.Parameters.Add("@LastPKModification", SqlDbType.DateTime).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@LastPKModification", SqlDbType.DateTime).Value = oIM.LastPKModification;
            }
            // SmallDateTime keeps only minute precision and covers a narrower range of years than
            // DateTime, so quoteLastModified and LastEngineeringTime are rounded when stored.
            cmd.Parameters.Add("@QuoteLastModified", SqlDbType.SmallDateTime).Value = quoteLastModified;
            if (oIM.LastEngineeringTime == DateTime.MinValue)
            {
                cmd.Parameters.Add("@LastEngineeringTime", SqlDbType.SmallDateTime).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@LastEngineeringTime", SqlDbType.SmallDateTime).Value = oIM.LastEngineeringTime;
            }
            //Move this flag to lineitemmaster so it is in line with design of lineitem.  Maybe eventually move it to quote since
            // it has to do with who can see the line item.
            if (!oIM.DMSServicePlaceholder)
            {
                // Only true is stored and false becomes NULL, the same mapping as
                // @FromQuoteTemplate.
                cmd.Parameters.Add("@DMSServicePlaceholder", SqlDbType.Bit).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@DMSServicePlaceholder", SqlDbType.Bit).Value = oIM.DMSServicePlaceholder;
            }

            // New with SCC and TD3
            if (oIM.PartUnitOfMeasureSource == PartUnitOfMeasureSource.None)
            {
                // None is stored as NULL, so a stored value is never the None member.
                cmd.Parameters.Add("@PartUnitOfMeasureSource", SqlDbType.TinyInt).Value = DBNull.Value;
            }
            else
            {
                //Save as an integer.  If it was set to unknown, then it wouldn't be saved anyways, so we don't have to worry about
                // finding a value that corresponds to unknown.
                cmd.Parameters.Add("@PartUnitOfMeasureSource", SqlDbType.TinyInt).Value = (byte)oIM.PartUnitOfMeasureSource;
            }

            // VendorIndependentPricing and ReorderFlag below are passed as they are, with no NULL
            // mapping.
            cmd.Parameters.Add("@VendorIndependentPricing", SqlDbType.Bit).Value = oIM.VendorIndependentPricing;

            // string.IsNullOrEmpty gives the same null-or-empty-to-NULL rule as the explicit
            // length checks above.
            if (!string.IsNullOrEmpty(oIM.IntegrationID))
            {
                cmd.Parameters.Add("@IntegrationID", SqlDbType.VarChar).Value = oIM.IntegrationID;
            }
            else
            {
                cmd.Parameters.Add("@IntegrationID", SqlDbType.VarChar).Value = DBNull.Value;
            }

            cmd.Parameters.Add("@ReorderFlag", SqlDbType.Bit).Value = oIM.ReorderFlag;

            // Unknown maps to NULL. Any other member is passed as oIM.InitialConfigurationMethod
            // with no cast, unlike the explicit byte cast used for PartUnitOfMeasureSource.
            if (oIM.InitialConfigurationMethod != InitialConfigurationMethods.Unknown)
            {
                cmd.Parameters.Add("@InitialConfigurationMethod", SqlDbType.TinyInt).Value = oIM.InitialConfigurationMethod;
            } else
            {
                cmd.Parameters.Add("@InitialConfigurationMethod", SqlDbType.TinyInt).Value = DBNull.Value;
            }

            // An empty image file ID stores NULL; any other ID is stored as given.
            if (oIM.ImageFileID != Guid.Empty)
            {
                cmd.Parameters.Add("@ImageFileID", SqlDbType.UniqueIdentifier).Value = oIM.ImageFileID;
            }
            else
            {
                cmd.Parameters.Add("@ImageFileID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }
            // A ClientSKUID of 0 means no SKU, so both the ID and the version become NULL and
            // ClientSKUVersion is ignored. For example, ID 0 with version 4 stores NULL and NULL,
            // while ID 15 with version 4 stores 15 and 4.
            if(oIM.ClientSKUID == 0)
            {
                cmd.Parameters.Add("@ClientSKUID", SqlDbType.Int).Value = DBNull.Value;
                cmd.Parameters.Add("@ClientSKUVersion", SqlDbType.Int).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@ClientSKUID", SqlDbType.Int).Value = oIM.ClientSKUID;
                cmd.Parameters.Add("@ClientSKUVersion", SqlDbType.Int).Value = oIM.ClientSKUVersion;
            }

            // PKCultureID is passed unconditionally, so a zero value is stored as 0 rather than
            // NULL.
            cmd.Parameters.Add("@PKCultureID", SqlDbType.Int).Value = oIM.PKCultureID;
            
            // The custom line name is read through oIM.TouchQuote; a null or empty name stores
            // NULL.
            if(!string.IsNullOrEmpty(oIM.TouchQuote.CustomLineName))
            {
                cmd.Parameters.Add("@CustomLineName", SqlDbType.VarChar).Value = oIM.TouchQuote.CustomLineName;
            }
            else
            {
                cmd.Parameters.Add("@CustomLineName", SqlDbType.VarChar).Value = DBNull.Value;
            }

            // A precautionary measure.  Not supposed to be null, but let's set to DBNull if they are.
            foreach (SqlParameter param in cmd.Parameters)
            {
                // ADO.NET treats a parameter whose Value is null as having no value supplied,
                // while DBNull.Value sends SQL NULL. This pass over every parameter added above
                // turns any remaining null into DBNull.Value.
                if (param.Value == null)
                    param.Value = DBNull.Value;
            }
        }
        #endregion

		#region InfoGather
		/// <summary>
		/// fills the ConfiguratorStruct structure with configurator information based on the specified versionID
		/// </summary>
		/// <param name="VersionID">the VersionID for which to get the information</param>
		/// <returns>ConfiguratorStruct instance</returns>
		public override ConfiguratorStruct GetVersionInfo(Guid VersionID, ConfiguratorClasses ClassToLoad)
		{
            // The cache key is the GUID text followed by the enum name. The same version requested
            // for two different classes is therefore cached twice, each entry with its own
            // ClassToLoad.
            string key = VersionID.ToString() + ClassToLoad.ToString();
            // Lock the thread until our check and possible calling of the backend is done.  That way it cannot
            // be double calling for this information and adding it twice.
            lock (m_oLockObject)
            {
                // The lock covers the lookup, the query and the insert. GetVersionInfo,
                // GetVersionID, GetUsersToApps and GetGroupsToApps all share m_oLockObject, so
                // each waits while any of the others is querying.
                if (m_dicVersionInfo.ContainsKey (key))
                {
                    return m_dicVersionInfo [key];
                }
                else
                {
                    // On a miss the query runs while the lock is still held. The struct is cached
                    // whether or not a row matched, so an unknown VersionID is stored with only
                    // ClassToLoad set and is never queried again for that key.
                    return m_oRetry.ExecuteWithRetry ((conn, trans) =>
                    {
                        ConfiguratorStruct cs = new ConfiguratorStruct ();
                        bool success = false;
                        // The join condition already limits rows to @VersionID. The loop below
                        // copies the first row whose VersionID matches, then stops with break.
                        using (SqlCommand cmd = new SqlCommand ("SELECT Configurators.AssemblyName, Configurators.ClassName, " +
                            "Configurators.ConfiguratorName, Configurators.ConfiguratorID, Configurators.LastUpdateCheck, Configurators.TTL, Configurators.ConfiguratorType " +
                        ",Versions.VersionID, Versions.Version, Versions.WorkingPath, Versions.PKVersion, versions.localdataaccesstype, versions.IncrementalPKType, versions.CompiledPKDLLType, Configurators.SecondaryClassName, Configurators.SecondaryConfiguratorName " +
                            "FROM Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID " +
                            "and Versions.VersionID = @VersionID", conn, trans))
                        {
                            // CommandTimeOut applies to this lookup; the archive and application
                            // queries below set it too, but GetVersionID does not.
                            cmd.CommandTimeout = CommandTimeOut;
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.AddWithValue ("@VersionID", VersionID);
                            using (SqlDataAdapter da = new SqlDataAdapter (cmd))
                            {
                                using (DataSet ds = new DataSet ())
                                {
                                    da.Fill (ds, "Version");
                                    if (ds.Tables ["Version"].Rows.Count > 0)
                                    {
                                        foreach (DataRow dr in ds.Tables [0].Rows)
                                        {
                                            if ((Guid)dr ["VersionID"] == VersionID)
                                            {
                                                // Required columns are cast directly, so a NULL in
                                                // any of them throws InvalidCastException. The
                                                // optional columns below are checked for DBNull
                                                // first and keep the struct's defaults when NULL.
                                                cs.AssemblyName = (string)dr ["AssemblyName"];
                                                cs.ClassName = (string)dr ["ClassName"];
                                                cs.ConfiguratorID = (Guid)dr ["ConfiguratorID"];
                                                cs.ConfiguratorName = (string)dr ["ConfiguratorName"];
                                                cs.LastUpdateCheck = (DateTime)dr ["LastUpdateCheck"];
                                                cs.TTL = (int)dr ["TTL"];
                                                cs.VersionNumber = (int)dr ["Version"];
                                                cs.Version = (Guid)dr ["VersionID"];
                                                cs.WorkingPath = (string)dr ["WorkingPath"];
                                                cs.PKVersion = (int)dr ["PkVersion"];
                                                cs.ConfiguratorType = (int)dr ["ConfiguratorType"];
                                                if (dr ["IncrementalPKType"] != System.DBNull.Value)
                                                {
                                                    cs.IncrementalPKType = (int)dr ["IncrementalPKType"];
                                                }
                                                if (dr ["CompiledPKDLLType"] != DBNull.Value)
                                                {
                                                    cs.CompiledPKDLLType = (int)dr ["CompiledPKDLLType"];
                                                }
                                                if (dr ["LocalDataAccessType"] != DBNull.Value)
                                                {
                                                    cs.LocalDataAccessType = (int)dr ["LocalDataAccessType"];
                                                }
                                                if (dr ["SecondaryClassName"] != DBNull.Value)
                                                {
                                                    cs.SecondaryClassName = (string)dr ["SecondaryClassName"];
                                                }
                                                if (dr ["SecondaryConfiguratorName"] != DBNull.Value)
                                                {
                                                    cs.SecondaryConfiguratorName = (string)dr ["SecondaryConfiguratorName"];
                                                }
                                                success = true;
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // PK version XML and brand data are loaded only when a row was found, and
                        // both calls reuse this query's connection and transaction.
                        if (success)
                        {
                            //Since the above is just returning the PKVersion, which is the current live
                            //version, this will return the LineID based on the PKVersion.  The field name is just
                            //a bit misleading.  This does not return specific versions from the
                            //PKVersionControlledValues table.
                            cs.PKVersionXML = GetPKVersionXML (cs.ConfiguratorType, cs.PKVersion, conn, trans);
                            cs.BrandPKVersionInformation = GetBrandPKVersions (cs.ConfiguratorType, cs.PKVersion, conn, trans);
                            // new List<int> copies the dictionary keys, so later changes to
                            // BrandIDs do not alter BrandPKVersionInformation.
                            cs.BrandIDs = new List<int> (cs.BrandPKVersionInformation.Keys);
                        }
                        cs.ClassToLoad = ClassToLoad;
                        // Dictionary.Add throws on a duplicate key; the lock together with the
                        // ContainsKey check above keeps two callers from inserting the same key.
                        m_dicVersionInfo.Add (key, cs);
                        return cs;
                    });
                }
            }
		}

		/// <summary>
		/// Returns true if a quote is contained in the archive.
		/// </summary>
		/// <param name="quoteID">The ID of the quote or line to be checked.</param>
        public override bool QuoteExistsInArchive(Guid quoteID)
		{
            // The public form obtains a connection and transaction from m_oRetry. The private
            // overload takes them as arguments, so it can also run inside a transaction another
            // method already holds.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return QuoteExistsInArchive(quoteID, conn, trans);
            });
		}

        private bool QuoteExistsInArchive(Guid quoteID, SqlConnection conn, SqlTransaction trans)
        {
            bool bRet = false;
            using (SqlCommand cmd = CreateCommand(conn, "QuoteExistsInArchive", CommandType.StoredProcedure, trans))
            {
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    // Existence depends only on whether the procedure returns at least one row.
                    // Column values are not read, so even a row of NULLs yields true.
                    if (dr.Read())
                        bRet = true;
                }
            }

            return bRet;
        }

        public override DateTime GetQuoteArchiveDate(Guid quoteID)
        {
            // This ExecuteWithRetry overload passes only a connection, and the command is not
            // attached to any transaction.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                DateTime dt = DateTime.MinValue;

                using (SqlCommand cmd = new SqlCommand("GetQuoteArchiveDate", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@QuoteID", quoteID);
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        // No row, or a NULL first column, leaves DateTime.MinValue as the result.
                        if (dr.Read() && !dr.IsDBNull(0))
                        {
                            dt = dr.GetDateTime(0);
                        }
                    }
                }
                return dt;
            });
        }

        public override List<string> GetUserAllowedApplications()
        {
            // this command returns the list of applicaations that a user has permission to
            if (UserID == Guid.Empty)
            {
                // With no user set, an empty list is returned without querying the database.
                return new List<string>();
            }
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                using (var cmd = conn.CreateCommand())
                {
                    cmd.CommandText = "dbo.UserHasApplicationList";
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@UserID", UserID);
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        List<string> lstApps = new List<string>();
                        while (dr.Read())
                        {
                            // DBNull.ToString returns an empty string, so a NULL Name is added as
                            // "" rather than skipped. GetUsersToApps and GetGroupsToApps skip
                            // NULLs with IsDBNull instead.
                            lstApps.Add(dr["Name"].ToString());
                        }
                        return lstApps;
                    }
                }
            });
        }

        public override List<string> GetUsersToApps(Guid userID)
        {
            // m_oLockObject is held for the whole query, so this call waits on, and holds up, the
            // cached lookups in this class even though nothing here is cached.
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    List<string> GroupsToApps = new List<string>();
                    using (SqlCommand cmd = new SqlCommand("GetUsersToApps", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@UserID", userID);
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                // Only the first column is read. NULL entries are skipped, and the
                                // list keeps the order of the procedure's result set.
                                if (!dr.IsDBNull(0))
                                {
                                    GroupsToApps.Add(dr.GetString(0));
                                }
                            }
                        }
                    }
                    return GroupsToApps;
                });
            }
        }

        public override List<string> GetGroupsToApps(Guid GroupID)
        {
            // Same locking and NULL-skipping as GetUsersToApps, with the procedure keyed by
            // @GroupID instead of @UserID.
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    List<string> GroupsToApps = new List<string>();
                    using (SqlCommand cmd = new SqlCommand("GetGroupsToApps", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@GroupID", GroupID);
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                if (!dr.IsDBNull(0))
                                {
                                    GroupsToApps.Add(dr.GetString(0));
                                }
                            }
                        }
                    }
                    return GroupsToApps;
                });
            }
        }

        #endregion

        #region WS CE Functions
        public override Guid GetVersionID(int PKVersion, ConfiguratorTypes type)
        {
            // The key is the PK version number followed by the type's name. For example, PKVersion
            // 12 gives "12" followed by that member's name.
            string key = PKVersion.ToString() + type.ToString();
            // Lock the thread until our check and possible calling of the backend is done.  That way it cannot
            // be double calling for this information and adding it twice.
            lock (m_oLockObject)
            {
                if (m_dicVersionIDs.ContainsKey(key))
                {
                    return m_dicVersionIDs[key];
                }
                else
                {
                    // The query runs without a transaction. Guid.Empty is cached when no row
                    // matches, so a missing version keeps returning Guid.Empty without another
                    // query. When several rows match, only the first one read is kept.
                    return m_oRetry.ExecuteWithRetry((conn) =>
                    {
                        Guid versionID = Guid.Empty;
                        using (SqlCommand cmd = new SqlCommand("Select VersionID from versions inner join configurators on " +
                            "configurators.configuratorid = versions.configuratorid where PKVersion = @PKVersion" +
                            " and configurators.configuratortype = @ConfiguratorType", conn))
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.AddWithValue("@PKVersion", PKVersion);
                            cmd.Parameters.AddWithValue("@ConfiguratorType", Convert.ToInt32(type));
                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                if (dr.Read())
                                {
                                    versionID = dr.GetGuid(0);
                                }
                            }
                        }
                        m_dicVersionIDs.Add(key, versionID);
                        return versionID;
                    });
                }
            }
        }

        #endregion
	}
}
