/*
 * Searches contacts in SQL Server through the SearchContacts stored procedure, using a connection
 * string taken from the shared configuration. The ConfigSettings setter must run before Search: it
 * finds this class's header, reads its "Connection String" entry and builds the retry helper that
 * Search uses on every call. GetSearchParms describes nine string filters, each tied to a stored
 * procedure parameter name. Search sends each supplied filter under that name after rewriting its
 * wildcards and maps each returned row into a ClientsStruct. InitalConfigSettings returns the
 * template of the single required entry that the setter later reads.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Xml.Serialization;

using WeltaRia;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.CentralizedContacts
{
    public class DataAccessSQL : IDataAccess
    {

        CentralizedContactsConfiguration m_oConfigSettings;
        /// <summary>
        /// Null until ConfigSettings is set; Search dereferences it, so calling Search first throws
        /// NullReferenceException.
        /// </summary>
        SqlServerRetry m_Retry;

        public DataAccessSQL()
        {


        }

        public CommonLibrary.ClientsStructList Search(CommonLibrary.SearchParmList searchParms)
        {
            // The list is created inside the lambda, so each time the retry helper invokes it, it
            // starts from an empty list; the list the lambda returns is Search's result.
            return m_Retry.ExecuteWithRetry(connection =>
            {
                CommonLibrary.ClientsStructList cList = new CommonLibrary.ClientsStructList();

                SqlCommand cmd;
                using (cmd = new SqlCommand("SearchContacts", connection))
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    //add search parms
                    foreach (CommonLibrary.SearchParm iSearchParm in searchParms)
                    {
                        // Parameter names and values come from the caller's list. A null Value
                        // becomes DBNull; otherwise, for example, "O'Br*" is sent as "O''Br%"
                        // after SearchString.
                        cmd.Parameters.AddWithValue(iSearchParm.SPValueName, (object)SearchString(iSearchParm.Value) ?? DBNull.Value);
                    }

                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            CommonLibrary.ClientsStruct cTMP = new CommonLibrary.ClientsStruct();
                            // Every column is read by name, so the result set must contain all 21
                            // of them or the reader throws IndexOutOfRangeException; a null column
                            // leaves the struct's field at its default.
                            if (dr["IntegrationID"] != System.DBNull.Value) { cTMP.IntegrationID = (string)dr["IntegrationID"]; }
                            if (dr["ShipName"] != System.DBNull.Value) { cTMP.ShipName = (string)dr["ShipName"]; }
                            if (dr["ShipAddr1"] != System.DBNull.Value) { cTMP.ShipAddr1 = (string)dr["ShipAddr1"]; }
                            if (dr["ShipAddr2"] != System.DBNull.Value) { cTMP.ShipAddr2 = (string)dr["ShipAddr2"]; }
                            if (dr["ShipCity"] != System.DBNull.Value) { cTMP.ShipCity = (string)dr["ShipCity"]; }
                            if (dr["ShipZip"] != System.DBNull.Value) { cTMP.ShipZip = (string)dr["ShipZip"]; }
                            if (dr["ShipState"] != System.DBNull.Value) { cTMP.ShipState = (string)dr["ShipState"]; }
                            if (dr["ShipPhone"] != System.DBNull.Value) { cTMP.ShipPhone = (string)dr["ShipPhone"]; }
                            if (dr["ShipFax"] != System.DBNull.Value) { cTMP.ShipFax = (string)dr["ShipFax"]; }
                            // ShipDiscount is unboxed as int and then widened to float, so the
                            // column must be an int; a decimal or other numeric type throws
                            // InvalidCastException. A value of 15 becomes 15f.
                            if (dr["ShipDiscount"] != System.DBNull.Value) { cTMP.ShipDiscount = (float)(int)dr["ShipDiscount"]; }
                            if (dr["ShipPaymentTerm"] != System.DBNull.Value) { cTMP.ShipPaymentTerm = (string)dr["ShipPaymentTerm"]; }
                            if (dr["ShipCustomerInfo"] != System.DBNull.Value) { cTMP.ShipCustomerInfo = (string)dr["ShipCustomerInfo"]; }

                            if (dr["BillName"] != System.DBNull.Value) { cTMP.BillName = (string)dr["BillName"]; }
                            if (dr["BillAddr1"] != System.DBNull.Value) { cTMP.BillAddr1 = (string)dr["BillAddr1"]; }
                            if (dr["BillAddr2"] != System.DBNull.Value) { cTMP.BillAddr2 = (string)dr["BillAddr2"]; }
                            if (dr["BillCity"] != System.DBNull.Value) { cTMP.BillCity = (string)dr["BillCity"]; }
                            if (dr["BillZip"] != System.DBNull.Value) { cTMP.BillZip = (string)dr["BillZip"]; }
                            if (dr["BillState"] != System.DBNull.Value) { cTMP.BillState = (string)dr["BillState"]; }
                            if (dr["BillPhone"] != System.DBNull.Value) { cTMP.BillPhone = (string)dr["BillPhone"]; }
                            if (dr["BillFax"] != System.DBNull.Value) { cTMP.BillFax = (string)dr["BillFax"]; }
                            if (dr["BillCustomerInfo"] != System.DBNull.Value) { cTMP.BillCustomerInfo = (string)dr["BillCustomerInfo"]; }

                            cList.Add(cTMP);
                        }

                    }


                    return cList;
                }
            });
        }
        public CentralizedContactsConfiguration ConfigSettings
        {
            set
            {
                m_oConfigSettings = value;

                string connectionString = string.Empty;

                //query configuration
                ConfigurationHeader cHeader = m_oConfigSettings.ConfigurationHeaderList["WeltaRia.CentralizedContacts.DataAccessSQL"];
                // The header is found by this class's full name; without it the connection string
                // stays empty. If the header exists but has no "Connection String" entry, the
                // lookup returns null and .Value throws.
                if(cHeader != null)
                {
                    connectionString = cHeader.ConfigurationData["Connection String"].Value;
                }

                // create the sql retry system
                m_Retry = new SqlServerRetry(connectionString, null);
            }
        }

        /// <summary>
        /// Returns the data list that is required to get info to access the data.
        /// </summary>
        public ConfigurationDataList InitalConfigSettings
        {
            get
            {
                ConfigurationDataList lDataList = new ConfigurationDataList();
                ConfigurationData config;

                config = new ConfigurationData();
                // This name must match the "Connection String" key that the ConfigSettings setter
                // reads.
                config.Name = "Connection String";
                config.Required = true;
                config.Value = "";
                lDataList.Add(config);
                return lDataList;

            }
        }

        /// <summary>
        /// Nine string filters in a fixed order. FieldName matches a result column read in Search,
        /// and SPValueName is the stored procedure parameter name that Search passes.
        /// </summary>
        public CommonLibrary.SearchParmList GetSearchParms()
        {
            CommonLibrary.SearchParmList sParms = new CommonLibrary.SearchParmList();
            CommonLibrary.SearchParm s;


            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Integration ID";
            s.FieldName = "IntegrationID";
            s.SPValueName = "@IntegrationID";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Billing Name";
            s.FieldName = "BillName";
            s.SPValueName = "@BillName";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Billing City";
            s.FieldName = "BillCity";
            s.SPValueName = "@BillCity";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Billing Zip";
            s.FieldName = "BillZip";
            s.SPValueName = "@BillZip";
            s.FieldType = typeof(string);
            sParms.Add(s);


            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Billing State";
            s.FieldName = "BillState";
            s.SPValueName = "@BillState";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Shipping Name";
            s.FieldName = "ShipName";
            s.SPValueName = "@ShipName";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Shipping City";
            s.FieldName = "ShipCity";
            s.SPValueName = "@ShipCity";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Shipping Zip";
            s.FieldName = "ShipZip";
            s.SPValueName = "@ShipZip";
            s.FieldType = typeof(string);
            sParms.Add(s);

            s = new CommonLibrary.SearchParm();
            s.DisplayName = "Shipping State";
            s.FieldName = "ShipState";
            s.SPValueName = "@ShipState";
            s.FieldType = typeof(string);
            sParms.Add(s);
            return sParms;
        }
        public ApplicationObject.clsApplicationObject AppObject
        {
            // The value is not stored; nothing in this class reads an application object.
            set
            {
            }
        }
        /// <summary>
        /// Rewrites user wildcards. % is stripped first, so a literal % cannot act as a wildcard.
        /// Single quotes are then doubled. * becomes % last, so the new % signs survive. "50%
        /// O'Br*" gives "50 O''Br%", and null passes through as null.
        /// </summary>
        string SearchString(string input)
        {
            string RetVal = input;
            if (input != null)
            {
                RetVal = input.Replace("%", "");
                RetVal = RetVal.Replace("'", "''");
                RetVal = RetVal.Replace("*", "%");
            }
            return RetVal;

        }
    }


}
