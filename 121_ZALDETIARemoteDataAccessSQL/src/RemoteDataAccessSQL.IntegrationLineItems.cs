/*
 * Reads integration data from SQL Server stored procedures into list objects, and builds an XML
 * "updatequote" message as a string. GetAllIntegrationLineItems runs inside the retry wrapper and
 * picks a V1 or V2 stored procedure. It maps each row into a StandardLineItem, guided by a
 * settings dictionary that GetSettingsDictionary builds from XML and that
 * GetAdditionalIntegrationSettingBool and GetValueFromAdditionalIntegrationSettings read.
 * GetAllIntegrationQuotePayments and CommonGetDealerVendors instead use a connection the caller
 * passes in. The private holder classes at the end carry per-line values, and LineItemDateInfo
 * copies only the dates that are set.
 */
#region Using directives

using ZALDETIA.DealerIntegration.Framework;
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Text;


using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.History;
using System.Xml.Serialization;



using ZALDETIA.RemoteDataAccess;








using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;


using System.Linq;



using System.Runtime.CompilerServices;
using Newtonsoft.Json;




using System.Windows.Forms.PropertyGridInternal;
#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Summary description for RemoteDataAccessSQL.
    /// </summary>
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        #region Private Methods

        /// <summary>
        /// Returns every line item for one line item master, read through a stored procedure chosen
        /// by schema version. includeDrawings is sent to the procedure and also changes how many
        /// columns count as standard. additionalSettings may be null, in which case no extra data
        /// is read.
        /// </summary>
        private StandardLineItemList GetAllIntegrationLineItems(System.Guid lineItemMasterID, QuoteRowSchemaVersions version, bool includeDrawings, Dictionary<string, string> additionalSettings)
        {
            // The whole body is the delegate given to the retry helper, which supplies the
            // connection. If the delegate runs more than once, each run starts from a fresh list,
            // so rows from an earlier attempt are not kept.
            return m_oRetry.ExecuteWithRetry(new Func<SqlConnection, StandardLineItemList>(conn =>
            {
                StandardLineItemList lineItems;
                StandardLineItem item;
                SqlDataReader sqlReader = null;
                string lineItemStoredProc;
                double tempDouble = 0.0;
                int tempInt = 0;
                // Starts at the full standard column count, which includes the three drawing
                // columns; it is lowered later when drawings are not requested.
                int fieldCount = STD_LI_FIELDS;
                // Stays false unless the "IncludeLineExtraData" setting is present. An unparseable
                // value also ends up false, because bool.TryParse assigns its out argument.
                bool getLineExtraData = false;

                lineItems = new StandardLineItemList();

                //get other settings
                GetAdditionalIntegrationSettingBool(additionalSettings, "IncludeLineExtraData", ref getLineExtraData);

                //select the stored proc
                if (version == QuoteRowSchemaVersions.VersionTwo)
                {
                    lineItemStoredProc = "LoadAllIntegrationLineItemV2";
                }
                else
                {
                    lineItemStoredProc = "LoadAllIntegrationLineItemV1";
                }
                //build the command
                SqlCommand GetLineItems = new SqlCommand(lineItemStoredProc, conn);
                GetLineItems.CommandType = CommandType.StoredProcedure;
                GetLineItems.CommandTimeout = CommandTimeOut;
                GetLineItems.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);
                GetLineItems.Parameters.AddWithValue("@IncludeDrawingInfo", includeDrawings);

                //retrieve the data
                sqlReader = GetLineItems.ExecuteReader();

                //loop through it to setup all of the LI objects
                while (sqlReader.Read())
                {
                    // Each numeric and boolean column below is converted by parsing its ToString
                    // text. A DBNull gives an empty string, TryParse fails, and the property keeps
                    // whatever value a new StandardLineItem starts with.
                    item = new StandardLineItem();
                    // Unlike the parsed columns, LineItemID is cast directly, so a DBNull or
                    // non-Guid value here throws and ends the read.
                    item.LineItemID = (System.Guid)sqlReader["LineItemID"];
                    if (int.TryParse(sqlReader["LineNumber"].ToString(), out tempInt))
                    {
                        item.LineNumber = tempInt;
                    }
                    if (int.TryParse(sqlReader["SeqID"].ToString(), out tempInt))
                    {
                        item.SeqID = tempInt;
                    }
                    if (int.TryParse(sqlReader["LineItemOrder"].ToString(), out tempInt))
                    {
                        item.LineItemOrder = tempInt;
                    }
                    if (int.TryParse(sqlReader["ConfiguratorType"].ToString(), out tempInt))
                    {
                        item.ConfiguratorType = tempInt;
                    }
                    bool tempBoolean;
                    // A column read as a .NET bool turns into "True" or "False", which
                    // bool.TryParse accepts; text such as "1" or "0" fails and leaves the flag
                    // unset.
                    if (bool.TryParse(sqlReader["Deleted"].ToString(), out tempBoolean))
                    {
                        item.Deleted = tempBoolean;
                    }
                    if (bool.TryParse(sqlReader["Canceled"].ToString(), out tempBoolean))
                    {
                        item.Canceled = tempBoolean;
                    }
                    if (bool.TryParse(sqlReader["SpecialOrderUnit"].ToString(), out tempBoolean))
                    {
                        item.SpecialOrderUnit = tempBoolean;
                    }
                    // Doubles are formatted and parsed with the current culture on both sides, so
                    // the text produced by ToString parses back under the same culture.
                    if (double.TryParse(sqlReader["Quantity"].ToString(), out tempDouble))
                    {
                        item.Quantity = tempDouble;
                    }
                    if (double.TryParse(sqlReader["DealerPrice"].ToString(), out tempDouble))
                    {
                        item.DealerPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["DealerExtendedPrice"].ToString(), out tempDouble))
                    {
                        item.DealerExtendedPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["DealerQuotePrice"].ToString(), out tempDouble))
                    {
                        item.DealerQuotePrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["CustomerPrice"].ToString(), out tempDouble))
                    {
                        item.CustomerPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["CustomerExtendedPrice"].ToString(), out tempDouble))
                    {
                        item.CustomerExtendedPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["CustomerListPrice"].ToString(), out tempDouble))
                    {
                        item.CustomerListPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["CustomerDiscountableAmount"].ToString(), out tempDouble))
                    {
                        item.CustomerDiscountableAmount = tempDouble;
                    }
                    if (double.TryParse(sqlReader["ManufacturerPrice"].ToString(), out tempDouble))
                    {
                        item.ManufacturerPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["ManufacturerExtendedPrice"].ToString(), out tempDouble))
                    {
                        item.ManufacturerExtendedPrice = tempDouble;
                    }

                    //add cost fields - PriceAndCostBackport
                    if (double.TryParse(sqlReader["ManufacturerCost"].ToString(), out tempDouble))
                    {
                        item.ManufacturerCost = tempDouble;
                    }

                    if (double.TryParse(sqlReader["ManufacturerExtendedCost"].ToString(), out tempDouble))
                    {
                        item.ManufacturerExtendedCost = tempDouble;
                    }

                    if (double.TryParse(sqlReader["ListPrice"].ToString(), out tempDouble))
                    {
                        item.ListPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["OriginalDealerPrice"].ToString(), out tempDouble))
                    {
                        item.OriginalDealerPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["OriginalListPrice"].ToString(), out tempDouble))
                    {
                        item.OriginalListPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["OriginalManufacturerPrice"].ToString(), out tempDouble))
                    {
                        item.OriginalManufacturerPrice = tempDouble;
                    }
                    if (double.TryParse(sqlReader["MarkupPct"].ToString(), out tempDouble))
                    {
                        item.MarkupPct = tempDouble;
                    }
                    if (double.TryParse(sqlReader["MarkupAmt"].ToString(), out tempDouble))
                    {
                        item.MarkupAmt = tempDouble;
                    }
                    if (double.TryParse(sqlReader["DealerHandling"].ToString(), out tempDouble))
                    {
                        item.DealerHandling = tempDouble;
                    }
                    if (double.TryParse(sqlReader["DealerMisc"].ToString(), out tempDouble))
                    {
                        item.DealerMisc = tempDouble;
                    }
                    if (double.TryParse(sqlReader["FreightCharge"].ToString(), out tempDouble))
                    {
                        item.FreightCharge = tempDouble;
                    }
                    if (double.TryParse(sqlReader["Tax1"].ToString(), out tempDouble))
                    {
                        item.Tax1 = tempDouble;
                    }
                    if (double.TryParse(sqlReader["Tax2"].ToString(), out tempDouble))
                    {
                        item.Tax2 = tempDouble;
                    }
                    if (double.TryParse(sqlReader["Tax3"].ToString(), out tempDouble))
                    {
                        item.Tax3 = tempDouble;
                    }
                    if (double.TryParse(sqlReader["Tax4"].ToString(), out tempDouble))
                    {
                        item.Tax4 = tempDouble;
                    }
                    if (double.TryParse(sqlReader["ManufacturerFreight"].ToString(), out tempDouble))
                    {
                        item.ManufacturerFreight = tempDouble;
                    }
                    // The date columns are checked for DBNull before the cast, because casting
                    // DBNull.Value to DateTime would throw an InvalidCastException.
                    if (sqlReader["ShipDate"] != System.DBNull.Value)
                    {
                        item.ShipDate = (DateTime)sqlReader["ShipDate"];
                    }
                    if (sqlReader["DateInvoiced"] != System.DBNull.Value)
                    {
                        item.DateInvoiced = (DateTime)sqlReader["DateInvoiced"];
                    }
                    if (sqlReader["DateShipped"] != System.DBNull.Value)
                    {
                        item.DateShipped = (DateTime)sqlReader["DateShipped"];
                    }

                    // These two are assigned unconditionally; a DBNull becomes an empty string
                    // rather than null.
                    item.ProductCode = sqlReader["ProductCode"].ToString();
                    item.IntegrationID = sqlReader["IntegrationID"].ToString();

                    //Save tiem to have to compress text info several times
                    //this would also save a lot time when receiving an quote because the string would not need 
                    //to be assigned to another object 
                    //and then saved to the DB
                    if (version == QuoteRowSchemaVersions.VersionTwo)
                    {
                        if (sqlReader["DescriptionComp"] != System.DBNull.Value)
                        {
                            // The raw bytes are passed to Zip.UnZipData and its result is stored
                            // as the description; the same is done for the room.
                            item.Description = Zip.UnZipData((byte[])sqlReader["DescriptionComp"]);
                        }
                        if (sqlReader["RoomComp"] != System.DBNull.Value)
                        {
                            item.Room = Zip.UnZipData((byte[])sqlReader["RoomComp"]);
                        }
                        // Extra data is only read when the setting asks for it. In version two the
                        // bytes are stored as they come from the column, with no conversion.
                        if (getLineExtraData && sqlReader["ExtraDataComp"] != System.DBNull.Value)
                        {
                            item.ExtraDataNative = (byte[])sqlReader["ExtraDataComp"];
                        }
                    }
                    else
                    {
                        if (sqlReader["Description"] != System.DBNull.Value)
                        {
                            item.Description = sqlReader["Description"].ToString();
                        }
                        if (sqlReader["Room"] != System.DBNull.Value)
                        {
                            item.Room = sqlReader["Room"].ToString();
                        }
                        // In version one the text is passed through Zip.ZipData, so
                        // ExtraDataNative receives bytes in both versions. Empty text is skipped,
                        // leaving the property unset.
                        if (getLineExtraData && sqlReader["ExtraData"] != System.DBNull.Value)
                        {
                            string extraData = sqlReader["ExtraData"].ToString();
                            if (!string.IsNullOrEmpty(extraData))
                            {
                                item.ExtraDataNative = Zip.ZipData(extraData);
                            }
                        }
                    }

                    //drawing info
                    if (includeDrawings)
                    {
                        if (sqlReader["UnitDrawingComp"] == System.DBNull.Value)
                        {
                            //Lookup it here
                            string hashCode = sqlReader["UnitDrawingHashCode"].ToString();
                            int hashCodeCheckDigit = 0;
                            // If the check digit fails to parse it stays 0. The test below then
                            // skips the lookup, as it does for an empty hash code.
                            int.TryParse(sqlReader["UnitDrawingHashCodeCheckDigit"].ToString(), out hashCodeCheckDigit);

                            if(!string.IsNullOrEmpty(hashCode) && hashCodeCheckDigit > 0)
                            {
                                item.SerializedDrawingPrimesNative = LoadUnitDrawingHash(hashCode, hashCodeCheckDigit);
                            }
                        }
                        else
                        {
                            item.SerializedDrawingPrimesNative = (byte[])sqlReader["UnitDrawingComp"];
                        }
                    }
                    else
                    {
                        // Without drawings the procedure is taken to omit the three drawing
                        // columns, so the first non-standard column index drops by 3. The value is
                        // the same on every row.
                        fieldCount = STD_LI_FIELDS - 3;
                    }


                    //check for number of fields 
                    // the drawing fields account for 3 of the standard fields

                    int sqlFieldCount = sqlReader.FieldCount;

                    // Every column past the standard set becomes an AdditionalField, keyed by the
                    // column name the reader reports. For example, if the reader reports
                    // fieldCount + 2 columns, indices fieldCount and fieldCount + 1 are read.
                    // Columns that are DBNull are skipped, so the list can be empty yet still be
                    // assigned.
                    if (sqlFieldCount > (fieldCount))
                    {
                        AdditionalFieldList list = new AdditionalFieldList();
                        // Extra columns are read from index fieldCount up to the last column
                        // the reader reports.
                        for (int x = fieldCount; x < sqlFieldCount; x++)
                        {
                            if (sqlReader[x] != System.DBNull.Value)
                            {
                                AdditionalField add = new AdditionalField();
                                add.FieldName = sqlReader.GetName(x);
                                add.Value = sqlReader[x].ToString();
                                list.Add(add);
                            }
                        }
                        item.AdditionalFields = list;
                    }

                    lineItems.Add(item);
                }

                return lineItems;
            }));
        }

        /// <summary>
        /// Loads the payments for one quote on a connection the caller owns; the reader is closed
        /// in the finally block, but the connection is left open. Rows are only mapped when the
        /// result set's first column is named Amount.
        /// </summary>
        private StandardQuotePaymentList GetAllIntegrationQuotePayments(System.Guid quoteID, SqlConnection pplusConn)
        {
            StandardQuotePaymentList payments;
            StandardQuotePayment payment;
            SqlDataReader sqlReader = null;
            float tempFloat;

            try
            {
                payments = new StandardQuotePaymentList();

                SqlCommand GetPayments = new SqlCommand("LoadAllIntegrationQuotePayments", pplusConn);
                GetPayments.CommandType = CommandType.StoredProcedure;
                GetPayments.CommandTimeout = CommandTimeOut;
                GetPayments.Parameters.AddWithValue("@QuoteID", quoteID);

                sqlReader = GetPayments.ExecuteReader();

                while (sqlReader.Read())
                {
                    payment = new StandardQuotePayment();

                    // The name test uses ToUpper, so any casing of "Amount" matches. If the first
                    // column has any other name, every row is skipped and an empty list is
                    // returned.
                    if (sqlReader.GetName(0).ToUpper().Equals("AMOUNT"))
                    {
                        //work around for access based sales
                        //most of the fields were not being passed so this fixed it

                        if (float.TryParse(sqlReader["Amount"].ToString(), out tempFloat))
                        {
                            payment.Amount = tempFloat;
                        }
                        // Payments whose Amount is zero after parsing are dropped entirely, so
                        // none of their other fields are read.
                        if (payment.Amount != 0)
                        {
                            payment.Description = sqlReader["Description"].ToString();
                            payment.IntegrationID = sqlReader["IntegrationID"].ToString();

                            // The date is cast only when non-null; the integer fields below are
                            // parsed from text and stay unset when parsing fails.
                            if (sqlReader["Date"] != System.DBNull.Value)
                                payment.Date = (DateTime)sqlReader["Date"];

                            int tempInt;
                            if (int.TryParse(sqlReader["PaymentType"].ToString(), out tempInt))
                            {
                                payment.PaymentType = tempInt;
                            }
                            if (int.TryParse(sqlReader["PaymentStatus"].ToString(), out tempInt))
                            {
                                payment.PaymentStatus = tempInt;
                            }
                            if (int.TryParse(sqlReader["VoidStatus"].ToString(), out tempInt))
                            {
                                payment.VoidStatus = tempInt;
                            }

                            payments.Add(payment);
                        }
                    }
                }
            }
            finally
            {
                // Closing here also runs when a read or cast throws, so the reader does not stay
                // open on the caller's connection.
                if (sqlReader != null && !sqlReader.IsClosed) 
                    sqlReader.Close();
            }
            return payments;
        }

        /// <summary>
        /// Builds the XML string for an "updatequote" message. The root holds messagedata, which in
        /// turn holds usermessage and updatedatabase/quote. backgroundprocessing and
        /// displaymessagetouser sit after messagedata as direct children of the root.
        /// </summary>
        string CreateUpdateQuoteFieldsMessage(Guid quoteID, string quoteNumber, clsNameValueList updateFields, bool backgroundProcessing, bool displayMessageToUser, DateTime lastServerUpdate)
        {
            //BEGIN create the message
            StringBuilder builder = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

            //start the XML doc
            xml.WriteStartElement("ZALDETIAMessage");
            xml.WriteAttributeString("type", "updatequote");
            // The invariant culture keeps the LastServerUpdate text independent of the machine's
            // regional settings.
            System.IFormatProvider usCulture = System.Globalization.CultureInfo.InvariantCulture;


            //add the data
            xml.WriteStartElement("messagedata");

            xml.WriteStartElement("usermessage");
            xml.WriteString("Quote " + quoteNumber + " updated");
            xml.WriteEndElement();

            xml.WriteStartElement("updatedatabase");
            xml.WriteStartElement("quote");

            xml.WriteStartElement("quoteid");
            xml.WriteString(quoteID.ToString());
            xml.WriteEndElement();
            xml.WriteStartElement("quotenumber");
            xml.WriteString(quoteNumber);
            xml.WriteEndElement();

            //add the fields
            foreach (clsNameValue item in updateFields)
            {
                xml.WriteStartElement(item.Name);
                xml.WriteString(item.Value);
                xml.WriteEndElement();
            }

            // DateTime.MinValue means no server update time, and the element is left out. Any
            // other value is written as four-digit year, month, day and 24-hour time.
            if (lastServerUpdate != DateTime.MinValue)
            {
                xml.WriteStartElement("LastServerUpdate");
                xml.WriteString(lastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", usCulture));
                xml.WriteEndElement();
            }

            // These three calls close quote, updatedatabase and messagedata, in that order, so the
            // two flags below land directly under the root.
            xml.WriteEndElement();
            xml.WriteEndElement();
            xml.WriteEndElement();

            xml.WriteStartElement("backgroundprocessing");
            // bool.ToString writes "True" or "False".
            xml.WriteString(backgroundProcessing.ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("displaymessagetouser");
            xml.WriteString(displayMessageToUser.ToString());
            xml.WriteEndElement();

            //wrap it up
            xml.WriteEndElement();
            // Flush and Close must come before reading the builder; otherwise buffered output,
            // including the closing root tag, could be missing from the returned string.
            xml.Flush();
            xml.Close();

            return builder.ToString();
        }

        /// <summary>
        /// Turns the additional-settings text into a name-to-value dictionary. A null or empty
        /// input returns null rather than an empty dictionary, which
        /// GetValueFromAdditionalIntegrationSettings tolerates.
        /// </summary>
        private Dictionary<string, string> GetSettingsDictionary(string additionalSettingsXML)
        {
            Dictionary<string, string> list = null;

            if (!string.IsNullOrEmpty(additionalSettingsXML))
            {
                list = new Dictionary<string, string>();

                bool boolValue;
                //deal with the old way of doing it first
                if (bool.TryParse(additionalSettingsXML, out boolValue))
                {
                    list.Add("IncludeDrawings", boolValue.ToString());
                }
                else
                {
                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(additionalSettingsXML);
                    // Only direct element children of the root element are read, with their
                    // InnerText as the value. For example, a root holding IncludeLineExtraData
                    // with text true yields one entry. When a name repeats, the first occurrence
                    // wins and later ones are ignored.
                    foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                    {
                        if (node.NodeType == XmlNodeType.Element && !list.ContainsKey(node.Name))
                        {
                            list.Add(node.Name, node.InnerText);
                        }
                    }

                }
            }
            return list;
        }

        /// <summary>
        /// Overwrites settingValue only when the setting exists. If it exists but is not "true" or
        /// "false" (case-insensitive), bool.TryParse still assigns its out argument, so the
        /// caller's default becomes false.
        /// </summary>
        void GetAdditionalIntegrationSettingBool(Dictionary<string, string> additionalSettings, string settingName, ref bool settingValue)
        {
            string tempValue = "";
            if (GetValueFromAdditionalIntegrationSettings(additionalSettings, settingName, ref tempValue))
            {
                bool.TryParse(tempValue, out settingValue);
            }
            return;
        }

        /// <summary>
        /// Returns true and copies the value only when the dictionary is non-null and holds the
        /// key. Otherwise variable is left untouched. Key matching follows the dictionary's
        /// comparer, which is case-sensitive for dictionaries built by GetSettingsDictionary.
        /// </summary>
        bool GetValueFromAdditionalIntegrationSettings(Dictionary<string, string> additionalSettings, string settingName, ref string variable)
        {
            bool ret = false;
            if (additionalSettings != null && additionalSettings.ContainsKey(settingName))
            {
                variable = additionalSettings[settingName];
                ret = true;
            }
            return ret;
        }

        /// <summary>
        /// Lists the dealer vendors for the current user and machine on the caller's connection.
        /// Columns are read by position, 0 through 9, so the stored procedure's column order must
        /// match these indices.
        /// </summary>
        DealerVendorDefinitionList CommonGetDealerVendors(SqlConnection conn)
        {
            DealerVendorDefinitionList dvList = new DealerVendorDefinitionList();

            using (SqlCommand command = new SqlCommand("GetDealerVendorsForUser", conn))
            {
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@UserID", gUserID);
                command.Parameters.AddWithValue("@MachineID", gMachineID);

                using (SqlDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        DealerVendorDefinition dv = new DealerVendorDefinition();

                        // Columns 0 and 1 are read without a null check, so a DBNull in either
                        // throws and aborts the whole list.
                        dv.ID = reader.GetInt32(0);
                        dv.Name = reader.GetString(1);

                        if (!reader.IsDBNull(2))
                        {
                            dv.UserName = reader.GetString(2);
                        }

                        if (!reader.IsDBNull(3))
                        {
                            dv.Password = reader.GetString(3);
                        }

                        if (!reader.IsDBNull(4))
                        {
                            dv.InstallLocation = reader.GetString(4);
                        }

                        if (!reader.IsDBNull(5))
                        {
                            // Convert.ToBoolean accepts either a bit or a numeric value, where
                            // non-zero is true.
                            dv.EnableCaching = Convert.ToBoolean(reader[5]);
                        }

                        if (!reader.IsDBNull(6))
                        {
                            dv.CachePriority = reader.GetInt32(6);
                        }

                        if (!reader.IsDBNull(7))
                        {
                            // The column is converted to Int16 and then cast to the enum; numbers
                            // with no named member still pass the cast.
                            dv.Type = (DealerVendorType)Convert.ToInt16(reader[7]);
                        }

                        if (!reader.IsDBNull(8))
                        {
                            dv.IconComp = (byte[])reader[8];
                        }

                        if (!reader.IsDBNull(9))
                        {
                            dv.LoginRemotely = Convert.ToBoolean(reader[9]);
                        }

                        dvList.Add(dv);
                    }
                }
            }

            return dvList;
        }
        #endregion
        /// <summary>
        /// Pairs a line ID with a byte payload.
        /// </summary>
        private class LineItemMasterMyBuildInfo
        {
            public System.Guid LineID { get; set; }
            public byte[] DataNative { get; set; }
        }

        /// <summary>
        /// Holds four strings that are all set together through the constructor.
        /// </summary>
        private class LineItemMasteri360Info
        {
            public string XML { get; set; }
            public string ConfiguratorVersion { get; set; }
            public string ConfigurationVersion { get; set; }
            public string ConfigurationName { get; set; }

            public LineItemMasteri360Info(string XML, string ConfiguratorVersion, string ConfigurationVersion, string ConfigurationName)
            {
                this.XML = XML;
                this.ConfiguratorVersion = ConfiguratorVersion;
                this.ConfigurationVersion = ConfigurationVersion;
                this.ConfigurationName = ConfigurationName;
            }
        }

        /// <summary>
        /// Holds the six optional quote, order and ship dates for a line item.
        /// </summary>
        private class LineItemDateInfo
        {
            public DateTime? StartQuoteDate { get; set; }
            public DateTime? StopQuoteDate { get; set; }
            public DateTime? StartOrderDate { get; set; }
            public DateTime? StopOrderDate { get; set; }
            public DateTime? StartShipDate { get; set; }
            public DateTime? StopShipDate { get; set; }

            /// <summary>
            /// Copies only the dates that have values. Dates left null keep whatever the target
            /// line item already has, rather than being cleared.
            /// </summary>
            public void ApplyToLineItem(clsLineItem li)
            {
                if (this.StartQuoteDate.HasValue)
                {
                    li.StartQuoteDate = this.StartQuoteDate.Value;
                }
                if (this.StopQuoteDate.HasValue)
                {
                    li.StopQuoteDate = this.StopQuoteDate.Value;
                }
                if (this.StartOrderDate.HasValue)
                {
                    li.StartOrderDate = this.StartOrderDate.Value;
                }
                if (this.StopOrderDate.HasValue)
                {
                    li.StopOrderDate = this.StopOrderDate.Value;
                }
                if (this.StartShipDate.HasValue)
                {
                    li.StartShipDate = this.StartShipDate.Value;
                }
                if (this.StopShipDate.HasValue)
                {
                    li.StopShipDate = this.StopShipDate.Value;
                }
            }
        }

        /// <summary>
        /// Bundles a line item object with its own ID, its master's ID and a parent line item ID,
        /// all set through the constructor.
        /// </summary>
        private class LineItemMetaData
        {
            public Guid LineItemID { get; set; }
            public Guid LineItemMasterID { get; set; }
            public clsLineItem LineItemObject { get; set; }
            public Guid ParentLineItemID { get; set; }

            public LineItemMetaData(Guid LineItemID, Guid LineItemMasterID, clsLineItem LineItemObject, Guid ParentLineItemID)
            {
                this.LineItemID = LineItemID;
                this.LineItemMasterID = LineItemMasterID;
                this.LineItemObject = LineItemObject;
                this.ParentLineItemID = ParentLineItemID;
            }
        }
    }

}
