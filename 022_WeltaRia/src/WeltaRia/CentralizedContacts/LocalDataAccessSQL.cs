/*
 * An IDataAccess source that searches the application's local database. GetSearchParms builds the
 * list of searchable fields. Some are always present, and billing fields are added unless the
 * application configuration hides them. Search passes the filled parameters, the local encryption
 * key and a shared list of field names to the local data access layer. The AppObject setter must
 * be called before either method, because both read the application object.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.CentralizedContacts
{
	/// <summary>
	/// Data access layer to access a LocalDataAccessSQL database and search for
    /// records.
	/// </summary>
	public class LocalDataAccessSQL : IDataAccess
	{
        /// <summary>
        /// Supplied through the AppObject setter. Search and GetSearchParms both read it.
        /// </summary>
        private clsApplicationObject m_oAppObject = null;

        /// <summary>
        /// Static, so all instances share one list of 22 field names. It is built once by the first
        /// constructor call and passed to every search.
        /// </summary>
        private static List<String> m_aEncryptedSPs = null;

		public LocalDataAccessSQL()
		{
            // Only the first instance fills the list. Later instances see it is non-null and skip
            // this block.
            if (m_aEncryptedSPs == null)
            {
                m_aEncryptedSPs = new List<String>(22);
                m_aEncryptedSPs.Add("ShipName");
                m_aEncryptedSPs.Add("ShipAddr1");
                m_aEncryptedSPs.Add("ShipAddr2");
                m_aEncryptedSPs.Add("ShipCity");
                m_aEncryptedSPs.Add("ShipCounty");
                m_aEncryptedSPs.Add("ShipZip");
                m_aEncryptedSPs.Add("ShipState");
                m_aEncryptedSPs.Add("ShipCountry");
                m_aEncryptedSPs.Add("ShipPhone");
                m_aEncryptedSPs.Add("ShipFax");
                m_aEncryptedSPs.Add("ShipCustomerInfo");
                m_aEncryptedSPs.Add("BillName");
                m_aEncryptedSPs.Add("BillAddr1");
                m_aEncryptedSPs.Add("BillAddr2");
                m_aEncryptedSPs.Add("BillCity");
                m_aEncryptedSPs.Add("BillCounty");
                m_aEncryptedSPs.Add("BillZip");
                m_aEncryptedSPs.Add("BillState");
                m_aEncryptedSPs.Add("BillCountry");
                m_aEncryptedSPs.Add("BillPhone");
                m_aEncryptedSPs.Add("BillFax");
                m_aEncryptedSPs.Add("BillCustomerInfo");
            }
        }

        #region IDataAccess Members

        /// <summary>
        /// Delegates the whole search to the local data access layer, together with the encryption
        /// key from the application object and the shared field-name list.
        /// </summary>
        public ClientsStructList Search(SearchParmList searchParms)
        {
            return m_oAppObject.LocalDataAccess.SearchForContacts(searchParms, m_oAppObject.LocalDataEncryptionKey, m_aEncryptedSPs);
        }

        //end interface IDataAccess
        #endregion

        #region Properties - IDataAccess

        public CentralizedContactsConfiguration ConfigSettings
        {
            // The setter ignores the value, so configuration passed in has no effect on this
            // class.
            set
            {
            }
        }

        public ConfigurationDataList InitalConfigSettings
        {
            get 
            {
                // Returns null. This class defines no initial settings of its own.
                return null;
            }
        }

        /// <summary>
        /// Builds the search field list in a fixed order: six fields that are always present, then
        /// up to six billing fields, each included unless its ContactSearchShow setting is
        /// FieldHidden. Example: with billing name and billing zip hidden, the list has 10 entries.
        /// Each entry uses the same text for FieldName and SPValueName.
        /// </summary>
        public SearchParmList GetSearchParms()
        {
            SearchParm sp;
            SearchParmList searchlist = new SearchParmList();

            sp = new SearchParm();
            // Some labels come from the configured system names, so what users see follows the
            // application configuration.
            sp.DisplayName = m_oAppObject.AppConfig.SystemNameContactIntegrationID;
            sp.FieldName = "IntegrationID";
            sp.SPValueName = "IntegrationID";
            sp.FieldType = typeof(string);

            searchlist.Add(sp); 

            sp = new SearchParm();
            sp.DisplayName = "Name";
            sp.FieldName = "ShipName";
            sp.SPValueName = "ShipName";
            sp.FieldType = typeof(string);
            
            searchlist.Add(sp); 

            sp = new SearchParm();
            sp.DisplayName = m_oAppObject.AppConfig.SystemNameShipping + " City";
            sp.FieldName = "ShipCity";
			sp.SPValueName = "ShipCity"; 
            sp.FieldType = typeof(string);

            searchlist.Add(sp); 

            sp = new SearchParm();
            sp.DisplayName = m_oAppObject.AppConfig.SystemNameShipping + " County";
            sp.FieldName = "ShipCounty";
			sp.SPValueName = "ShipCounty"; 
            sp.FieldType = typeof(string);

            searchlist.Add(sp); 

            sp = new SearchParm();
            sp.DisplayName = m_oAppObject.AppConfig.SystemNameShipping + " Postal Code";
            sp.FieldName = "ShipZip";
			sp.SPValueName = "ShipZip"; 
            sp.FieldType = typeof(string);

            searchlist.Add(sp); 

            sp = new SearchParm();
            sp.DisplayName = m_oAppObject.AppConfig.SystemNameShipping + " State";
            sp.FieldName = "ShipState";
			sp.SPValueName = "ShipState"; 
            sp.FieldType = typeof(string);

            searchlist.Add(sp); 
            // Each billing field is checked separately, so any mix of them can appear.
            if (m_oAppObject.AppConfig.ContactSearchShowBillingName != ControlStateEnum.FieldHidden)
            {
                sp = new SearchParm();
                sp.DisplayName = "Billing Name";
                sp.FieldName = "BillName";
			    sp.SPValueName = "BillName"; 
                sp.FieldType = typeof(string);

                searchlist.Add(sp); 
            }
            if (m_oAppObject.AppConfig.ContactSearchShowBillingCity != ControlStateEnum.FieldHidden)
            {
                sp = new SearchParm();
                sp.DisplayName = "Billing City";
                sp.FieldName = "BillCity";
			    sp.SPValueName = "BillCity"; 
                sp.FieldType = typeof(string);

                searchlist.Add(sp); 
            }

            if (m_oAppObject.AppConfig.ContactSearchShowBillingCounty != ControlStateEnum.FieldHidden)
            {
                sp = new SearchParm();
                sp.DisplayName = "Billing County";
                sp.FieldName = "BillCounty";
			    sp.SPValueName = "BillCounty"; 
                sp.FieldType = typeof(string);

                searchlist.Add(sp); 
            }

            if (m_oAppObject.AppConfig.ContactSearchShowBillingZip != ControlStateEnum.FieldHidden)
            {
                sp = new SearchParm();
                sp.DisplayName = "Billing Postal Code";
                sp.FieldName = "BillZip";
			    sp.SPValueName = "BillZip"; 
                sp.FieldType = typeof(string);

                searchlist.Add(sp); 
            }

            if (m_oAppObject.AppConfig.ContactSearchShowBillingState != ControlStateEnum.FieldHidden)
            {
                sp = new SearchParm();
                sp.DisplayName = "Billing State";
                sp.FieldName = "BillState";
			    sp.SPValueName = "BillState"; 
                sp.FieldType = typeof(string);

                searchlist.Add(sp); 
            }

            if (m_oAppObject.AppConfig.ContactSearchShowBillingCountry != ControlStateEnum.FieldHidden)
            {
                sp = new SearchParm();
                sp.DisplayName = "Billing Country";
                sp.FieldName = "BillCountry";
			    sp.SPValueName = "BillCountry"; 
                sp.FieldType = typeof(string);

                searchlist.Add(sp); 
            }

            return searchlist;
        }

		/// <summary>
		/// Write-only; it must be set before Search or GetSearchParms is called.
		/// </summary>
		public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
		{
			set
			{
				m_oAppObject = value;
			}
		}


		#endregion
	}
}
